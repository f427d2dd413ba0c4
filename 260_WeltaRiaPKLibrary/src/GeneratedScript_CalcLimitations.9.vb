Imports ZALDETIA.Applications.ImportExport.Common
Imports System.Math
Imports WeltaRia.DataAccess
Imports WeltaRia.Interface
Imports WeltaRia.DBClass

Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations


#Region "code for Rule 'R72187'"

#Region "Precondition Check"

#Region "Window Level (No CF Set)"

#End Region

#Region "Window Set Level (No CF)"

#End Region

#Region "Wrap Level (No CF Set)"

#End Region

#Region "App Level (No Q check)"

#End Region

#Region "WindowGroupLevel (No CF Set)"

#End Region

#End Region
    'Rule 'CustomLimit_2932'
    '       For Each Model 'W/O Boulder Packer (5/8") (Use on ClosedBack Only)'
    '       Table 'Environmental_Cycling_Table'
    'Rule 'R72187' definition: If (CF_IsFrench = True) Then Width_of_Frame_Material = [3.5"][MsgBox("Code not Supported for French UOM, please verify")]
    'Rule 'R72187' definition: If (CF_IsEnglish = True) Then Width_of_Frame_Material = [3.5"]
    <JitInPKCachingAttribute()> Private Sub ApplyRuleBasedLimitations_R72187(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)


        ' The IsFrench condition is computed once per window and cached on winProps. Later rules
        ' see CFNotSet_IsFrench cleared and reuse CF_IsFrench without calling CustomCondition
        ' again. This check must stay ahead of any read of CF_IsFrench, or the value would be read
        ' before it was ever computed.
        If winProps.CFNotSet_IsFrench Then
            winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            ' The flag is cleared only after CustomCondition returns. If that call throws, the
            ' next rule evaluated for this window tries it again.
            winProps.CFNotSet_IsFrench = False
        End If

        ' French and English are checked independently, not as If/Else. If both conditions hold,
        ' two limitations with different messages are added for the same question.
        If winProps.CF_IsFrench Then
            ' The level and type enum flags are combined with Or into bitmasks and passed as
            ' Integer. This limitation applies at every level from App down to Window, as a
            ' customer-editable, auto-correcting value.
            Dim rln = CreateLimitation(GetRuleMessage_72186(), CInt((LimitationLevels.App Or LimitationLevels.WindowGroup Or LimitationLevels.Wrap Or LimitationLevels.WindowSet Or LimitationLevels.Window)), CInt((LimitationTypes.CustomerUserEdit Or LimitationTypes.AutoCorrectingValueCalculation)), winProps.Q64_Frame_InteriorPostMaterial)
            Dim ln As WeltaRia.Limitations = rln
            ln.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q64_Frame_InteriorPostMaterial})
#Region "Apply limitations to window set quesions (no members)"

#End Region

#Region "Apply limitations to window question(s) (can have members)"

#End Region
            ' The limitation is added only when no equal entry is already in LimitationErrors, so
            ' running the rule again for the same window does not list a duplicate.
            If Not SourceCommon.LimitationErrors.Contains(rln) Then
                SourceCommon.LimitationErrors.Add(rln)
            End If
        End If

        ' This uses the same evaluate-once caching as IsFrench but with its own flag. The two
        ' conditions are cached separately, so evaluating one never sets the other.
        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If

        ' This reads the value cached just above, or cached earlier by another rule for this
        ' window.
        If winProps.CF_IsEnglish Then
            ' Same levels, types and question as the French branch; only the message differs.
            Dim rln = CreateLimitation(GetRuleMessage_72188(), CInt((LimitationLevels.App Or LimitationLevels.WindowGroup Or LimitationLevels.Wrap Or LimitationLevels.WindowSet Or LimitationLevels.Window)), CInt((LimitationTypes.CustomerUserEdit Or LimitationTypes.AutoCorrectingValueCalculation)), winProps.Q64_Frame_InteriorPostMaterial)
            Dim ln As WeltaRia.Limitations = rln
            ln.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q64_Frame_InteriorPostMaterial})
#Region "Apply limitations to window set quesions (no members)"

#End Region

#Region "Apply limitations to window question(s) (can have members)"

#End Region
            If Not SourceCommon.LimitationErrors.Contains(rln) Then
                SourceCommon.LimitationErrors.Add(rln)
            End If
        End If
    End Sub
#End Region
#Region "code for Rule 'R72784'"

#Region "Precondition Check"

#Region "Window Level (No CF Set)"

#End Region

#Region "Window Set Level (No CF)"

#End Region

#Region "Wrap Level (No CF Set)"

#End Region

#Region "App Level (No Q check)"

#End Region

#Region "WindowGroupLevel (No CF Set)"

#End Region

#End Region
    'Rule 'CustomLimit_2938'
    '       For Each Model 'Casement'
    '       For Each Model 'Casement w/ Brick Mould'
    '       Table 'Model_Size_Spacing_Options_Table'
    'Rule 'R72784' definition: If (CF_IsEnglish = True) Then Interior_Jamb_Extension_Depth = ProductMultiplier(([1.5"], 1)[0x07EA 11]) (Limitation Type: VisibilityReset, State: NotSet, Member: 'CustomDimensions'(((
    '"3-3/4""2""5-3/4""2-3/4""4-1/2"""[0x03E8 57]))))
    'Rule 'R72784' definition: If (CF_IsFrench = True) Then Interior_Jamb_Extension_Depth = ProductMultiplier(([1.5"], 1)[0x07EA 11]) (Limitation Type: VisibilityReset, State: NotSet, Member: 'CustomDimensions'(((
    '"3-3/4""2""5-3/4""2-3/4""4-1/2"""[0x03E8 57]))))
    <JitInPKCachingAttribute()> Private Sub ApplyRuleBasedLimitations_R72784(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)


        ' This rule evaluates English before French. Each result is cached independently, so
        ' swapping the two blocks changes only the order of the CustomCondition calls.
        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If

        If winProps.CF_IsEnglish Then
            ' This limitation is scoped to the Window level only and uses the User type. It
            ' targets the custom interior jamb extension width question.
            Dim rln = CreateLimitation(GetRuleMessage_72779(), CInt((LimitationLevels.Window)), CInt((LimitationTypes.User Or LimitationTypes.AutoCorrectingValueCalculation)), winProps.Q73_Frame_CustomInteriorJambExtensionWidth)
            Dim ln As WeltaRia.Limitations = rln
            ln.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q73_Frame_CustomInteriorJambExtensionWidth})
#Region "Apply limitations to window set quesions (no members)"

#End Region

#Region "Apply limitations to window question(s) (can have members)"

#End Region
            ' The duplicate guard works the same way as in the other rules, so repeated evaluation
            ' leaves one equal entry.
            If Not SourceCommon.LimitationErrors.Contains(rln) Then
                SourceCommon.LimitationErrors.Add(rln)
            End If
        End If

        If winProps.CFNotSet_IsFrench Then
            winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsFrench = False
        End If

        ' As with English, if both conditions are true, each branch adds its own limitation to the
        ' same question.
        If winProps.CF_IsFrench Then
            Dim rln = CreateLimitation(GetRuleMessage_72785(), CInt((LimitationLevels.Window)), CInt((LimitationTypes.User Or LimitationTypes.AutoCorrectingValueCalculation)), winProps.Q73_Frame_CustomInteriorJambExtensionWidth)
            Dim ln As WeltaRia.Limitations = rln
            ln.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q73_Frame_CustomInteriorJambExtensionWidth})
#Region "Apply limitations to window set quesions (no members)"

#End Region

#Region "Apply limitations to window question(s) (can have members)"

#End Region
            If Not SourceCommon.LimitationErrors.Contains(rln) Then
                SourceCommon.LimitationErrors.Add(rln)
            End If
        End If
    End Sub
#End Region
#Region "code for Rule 'R74031'"

#Region "Precondition Check"

#Region "Window Level)"

#End Region

#Region "Window Set Level (No CF)"

#End Region

#Region "Wrap Level (No CF Set)"

#End Region

#Region "App Level (No Q check)"

#End Region

#Region "WindowGroupLevel (No CF Set)"

#End Region

#End Region
    'Rule 'CustomLimit_2946'
    '       For Each Model 'Casement'
    '       For Each Model 'Casement w/ Brick Mould'
    '       Table 'Model_Size_Spacing_Options_Table'
    'Rule 'R74031' definition: If (
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [1/2 Lite] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    '         OR
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [3/4 Lite] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    '         OR
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [53] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    '         OR
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [64] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    '         OR
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [Other] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    ' ) Then 
    '      ('Rule 'CustomMsg_3000' definition: CustomMessage([The proper Glass Oppening Codes are 44, 45, 46, 47, 48 4464, 4564, 4664, 4764, 4864 if using Triple glass])'
    '                             Custom field 'CustomFieldPromptType'= 'CustomMessageLimit'
    '                            LimitationType: ValidationError
    '                           Message: ''The proper Glass Oppening Codes are 44, 45, 46, 47, 48 4464, 4564, 4664, 4764, 4864 if using Triple glass''
    '                           Severity: Error
    '                           RedirectToName: ''
    '         'Rule 'R74032' definition: If (CF_IsFrench = True) Then C.L.F._Position_1 = [None][MsgBox("Code not Supported for French UOM, please verify")]
    '            Rule 'R74032' definition: If (CF_IsEnglish = True) Then C.L.F._Position_1 = [None]
    'Rule 'R74031' definition: If (
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [1/2 Lite] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    '         OR
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [3/4 Lite] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    '         OR
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [53] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    '         OR
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [64] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    '         OR
    '            QV32_UnitType<~DirectSet_SidelitePanelsWithGlassOptions> = [Other] AND 
    '            IsVisible(<Q32_UnitType_DirectSetSideliteOptions>)
    ' ) Then 
    '      ('Rule 'CustomMsg_3000' definition: CustomMessage([The proper Glass Oppening Codes are 44, 45, 46, 47, 48 4464, 4564, 4664, 4764, 4864 if using Triple glass])'
    '                             Custom field 'CustomFieldPromptType'= 'CustomMessageLimit'
    '                            LimitationType: ValidationError
    '                           Message: ''The proper Glass Oppening Codes are 44, 45, 46, 47, 48 4464, 4564, 4664, 4764, 4864 if using Triple glass''
    '                           Severity: Error
    '                           RedirectToName: ''
    '         'Rule 'R74032' definition: If (CF_IsFrench = True) Then C.L.F._Position_1 = [None][MsgBox("Code not Supported for French UOM, please verify")]
    '            Rule 'R74032' definition: If (CF_IsEnglish = True) Then C.L.F._Position_1 = [None]
    <JitInPKCachingAttribute()> Private Sub ApplyRuleBasedLimitations_R74031(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)

        ' R74032 runs only when the direct-set sidelite answer equals one of "1/2 Lite", "3/4
        ' Lite", "53", "64" or "Other" and the sidelite options question is visible. Otherwise the
        ' GoTo jumps straight to End Sub. AndAlso binds tighter than OrElse, so each value test
        ' pairs with its own visibility test, and Not wraps the whole OR chain. An answer of
        ' Nothing compares equal to an empty string in Visual Basic, so it matches none of the
        ' five values and the rule is skipped.
        If Not (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite" AndAlso IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions) OrElse winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer = "3/4 Lite" AndAlso IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions) OrElse winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer = "53" AndAlso IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions) OrElse winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer = "64" AndAlso IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions) OrElse winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer = "Other" AndAlso IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)) Then GoTo endLbl_53_27
        ' This line is reached only when the precondition above holds. R74032 then adds its
        ' limitations on the door glass family question.
        ApplyRuleBasedLimitations_R74032(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
endLbl_53_27:
    End Sub
#End Region
#Region "code for Rule 'R74032'"

#Region "Precondition Check"

#Region "Window Level (No CF Set)"

#End Region

#Region "Window Set Level (No CF)"

#End Region

#Region "Wrap Level (No CF Set)"

#End Region

#Region "App Level (No Q check)"

#End Region

#Region "WindowGroupLevel (No CF Set)"

#End Region

#End Region
    'Rule 'CustomLimit_2946'
    '       For Each Model 'Casement'
    '       For Each Model 'Casement w/ Brick Mould'
    '       Table 'Model_Size_Spacing_Options_Table'
    'Rule 'R74032' definition: If (CF_IsFrench = True) Then C.L.F._Position_1 = [None][MsgBox("Code not Supported for French UOM, please verify")]
    'Rule 'R74032' definition: If (CF_IsEnglish = True) Then C.L.F._Position_1 = [None]
    <JitInPKCachingAttribute()> Private Sub ApplyRuleBasedLimitations_R74032(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)


        If winProps.CFNotSet_IsFrench Then
            winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsFrench = False
        End If

        If winProps.CF_IsFrench Then
            ' Both branches target Q10_DoorPanel_DoorGlassFamily at every level; the French and
            ' English limitations differ only in their message.
            Dim rln = CreateLimitation(GetRuleMessage_74030(), CInt((LimitationLevels.App Or LimitationLevels.WindowGroup Or LimitationLevels.Wrap Or LimitationLevels.WindowSet Or LimitationLevels.Window)), CInt((LimitationTypes.CustomerUserEdit Or LimitationTypes.AutoCorrectingValueCalculation)), winProps.Q10_DoorPanel_DoorGlassFamily)
            Dim ln As WeltaRia.Limitations = rln
            ln.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q10_DoorPanel_DoorGlassFamily})
#Region "Apply limitations to window set quesions (no members)"

#End Region

#Region "Apply limitations to window question(s) (can have members)"

#End Region
            If Not SourceCommon.LimitationErrors.Contains(rln) Then
                SourceCommon.LimitationErrors.Add(rln)
            End If
        End If

        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If

        If winProps.CF_IsEnglish Then
            Dim rln = CreateLimitation(GetRuleMessage_74033(), CInt((LimitationLevels.App Or LimitationLevels.WindowGroup Or LimitationLevels.Wrap Or LimitationLevels.WindowSet Or LimitationLevels.Window)), CInt((LimitationTypes.CustomerUserEdit Or LimitationTypes.AutoCorrectingValueCalculation)), winProps.Q10_DoorPanel_DoorGlassFamily)
            Dim ln As WeltaRia.Limitations = rln
            ln.SetSourceWindowQuestions(New WeltaRia.Question() {winProps.Q10_DoorPanel_DoorGlassFamily})
#Region "Apply limitations to window set quesions (no members)"

#End Region

#Region "Apply limitations to window question(s) (can have members)"

#End Region
            If Not SourceCommon.LimitationErrors.Contains(rln) Then
                SourceCommon.LimitationErrors.Add(rln)
            End If
        End If
    End Sub
#End Region
#Region "code for Rule 'R74069'"

#Region "Precondition Check"

#Region "Window Level)"

#End Region

#Region "Window Set Level (No CF)"

#End Region

#Region "Wrap Level (No CF Set)"

#End Region

#Region "App Level (No Q check)"

#End Region

#Region "WindowGroupLevel (No CF Set)"

#End Region

#End Region
    'Rule 'CustomLimit_3033'
    '       For Each Model 'Single Hung Window 48'
    'Rule 'R74069' definition: If (
    '             QV29_Frame_SillDepthAnswer CONTAINS [w/ 2 1/2" Extended] AND 
    '            NOT IsNullOrEmpty(QV29_Frame_SillDepthAnswer) AND 
    '            IsVisible(<D33_FrameWidth>)
    '         OR
    '             QV29_Frame_SillDepthAnswer CONTAINS [w/ 4" Extended] AND 
    '            NOT IsNullOrEmpty(QV29_Frame_SillDepthAnswer) AND 
    '            IsVisible(<D33_FrameWidth>)
    ' ) Then 
    '       '(
    '         'Rule 'R74070' definition: If (CF_IsFrench = True) Then Frame_Width = [114][MsgBox("Code not Supported for French UOM, please verify")]
    '         'Rule 'R74071' definition: If (CF_IsEnglish = True) Then Frame_Width = [114]
    '       'Rule 'R74070' definition: If (CF_IsFrench = True) Then Frame_Width = [114][MsgBox("Code not Supported for French UOM, please verify")]
    '       'Rule 'R74071' definition: If (CF_IsEnglish = True) Then Frame_Width = [114]
    'Rule 'R74069' definition: If (
    '             QV29_Frame_SillDepthAnswer CONTAINS [w/ 2 1/2" Extended] AND 
    '            NOT IsNullOrEmpty(QV29_Frame_SillDepthAnswer) AND 
    '            IsVisible(<D33_FrameWidth>)
    '         OR
    '             QV29_Frame_SillDepthAnswer CONTAINS [w/ 4" Extended] AND 
    '            NOT IsNullOrEmpty(QV29_Frame_SillDepthAnswer) AND 
    '            IsVisible(<D33_FrameWidth>)
    ' ) Then 
    '       '(
    '         'Rule 'R74070' definition: If (CF_IsFrench = True) Then Frame_Width = [114][MsgBox("Code not Supported for French UOM, please verify")]
    '         'Rule 'R74071' definition: If (CF_IsEnglish = True) Then Frame_Width = [114]
    '       'Rule 'R74070' definition: If (CF_IsFrench = True) Then Frame_Width = [114][MsgBox("Code not Supported for French UOM, please verify")]
    '       'Rule 'R74071' definition: If (CF_IsEnglish = True) Then Frame_Width = [114]
    <JitInPKCachingAttribute()> Private Sub ApplyRuleBasedLimitations_R74069(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)

        ' The IsNullOrEmpty test comes before each IndexOf, and AndAlso short-circuits, so IndexOf
        ' is never called on Nothing. The match is a case-insensitive substring search, and the
        ' doubled quote in each literal is a single inch mark. An answer such as Sill W/ 4"
        ' Extended passes, while 4" Extended without the "w/ " prefix does not. Visibility is
        ' tested on the frame width dimension in both branches.
        If Not (Not String.IsNullOrEmpty(winProps.QV29_Frame_SillDepthAnswer) AndAlso winProps.QV29_Frame_SillDepthAnswer.IndexOf("w/ 2 1/2"" Extended", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.D84_FrameWidthFree) OrElse Not String.IsNullOrEmpty(winProps.QV29_Frame_SillDepthAnswer) AndAlso winProps.QV29_Frame_SillDepthAnswer.IndexOf("w/ 4"" Extended", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.D84_FrameWidthFree)) Then GoTo endLbl_172_27
        ' The frame width limitations of R74070 are applied only when one of the two extended-sill
        ' matches holds.
        ApplyRuleBasedLimitations_R74070(SourceCommon, gaProps, wrapProps, winProps, wsProps, wgProps)
endLbl_172_27:
    End Sub
#End Region
#Region "code for Rule 'R74070'"

#Region "Precondition Check"

#Region "Window Level (No CF Set)"

#End Region

#Region "Window Set Level (No CF)"

#End Region

#Region "Wrap Level (No CF Set)"

#End Region

#Region "App Level (No Q check)"

#End Region

#Region "WindowGroupLevel (No CF Set)"

#End Region

#End Region
    'Rule 'CustomLimit_3033'
    '       For Each Model 'Single Hung Window 48'
    'Rule 'R74070' definition: If (CF_IsFrench = True) Then Frame_Width = [114][MsgBox("Code not Supported for French UOM, please verify")]
    'Rule 'R74071' definition: If (CF_IsEnglish = True) Then Frame_Width = [114]
    'Rule 'R74070' definition: If (CF_IsFrench = True) Then Frame_Width = [114][MsgBox("Code not Supported for French UOM, please verify")]
    'Rule 'R74071' definition: If (CF_IsEnglish = True) Then Frame_Width = [114]
    <JitInPKCachingAttribute()> Private Sub ApplyRuleBasedLimitations_R74070(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)


        If winProps.CFNotSet_IsFrench Then
            winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsFrench = False
        End If

        If winProps.CF_IsFrench Then
            ' R74070 adds its limitations to D38_FrameWidthFree at the Window level only, as a
            ' user-editable, auto-correcting value.
            Dim rln = CreateLimitation(GetRuleMessage_74068(), CInt((LimitationLevels.Window)), CInt((LimitationTypes.User Or LimitationTypes.AutoCorrectingValueCalculation)), winProps.D38_FrameWidthFree)
            ' The same duplicate guard is used here; an entry equal to one already listed is not
            ' added again.
            If Not SourceCommon.LimitationErrors.Contains(rln) Then
                SourceCommon.LimitationErrors.Add(rln)
            End If
        End If

        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If

        If winProps.CF_IsEnglish Then
            ' Same level, types and question as the French branch; only the message differs.
            Dim rln = CreateLimitation(GetRuleMessage_74071(), CInt((LimitationLevels.Window)), CInt((LimitationTypes.User Or LimitationTypes.AutoCorrectingValueCalculation)), winProps.D38_FrameWidthFree)
            If Not SourceCommon.LimitationErrors.Contains(rln) Then
                SourceCommon.LimitationErrors.Add(rln)
            End If
        End If
    End Sub
#End Region
End Class
