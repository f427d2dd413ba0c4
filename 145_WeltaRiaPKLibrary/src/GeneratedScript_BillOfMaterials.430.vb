' Each function turns a window and an assembly/part pair into a part-ID string for one case
' number, starting from an empty result. Every case copies the window, its parent wrapping and its
' grille app onto a fresh BOMRule. Most cases also wrap the window in a case-specific WindowInfo
' object, then test the series ID, the assembly ID or a frame-vintage answer. A matching branch
' either sets the string or appends to it, and each step is followed at once by a history entry
' carrying the rule number and the running value. Some cases hand the work to a companion _R
' function that receives the still-empty result, the rule and the window info, and returns the
' final string; when no branch matches, the empty string comes back.
Imports WeltaRia.Interfaces
Imports WeltaRia.Common
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.CommonClasses

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the part ID for case 438. Only series 1 windows get a value, and all of the work,
    ''' including a lookup-table step, happens in the companion function. Any other series returns
    ''' the empty string without writing history.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case438(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        ' Reading ParentWrapping dereferences the window, so a Nothing SourceWindow raises a
        ' NullReferenceException here, before any rule runs or any history is written.
        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        ' The rule is filled with the window context here and passed to the companion, so the
        ' later rule-variable evaluation and lookup see this window, its wrapping and its grille
        ' app.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        ' The case-specific window info exposes the series ID tested below and the interior
        ' aluminum base color answer that the companion feeds into the lookup.
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC438(oCurrentWindow)

        'Closed case: 438
        If winProps.iSeriesID = 1 Then
            ' sResult is still empty at this point, and rc is passed ByVal, so the companion's
            ' string reaches the caller only through this returned value.
            Return GetWindowPartIDValue_Case438_R67790(AssemblyID, PartID, sResult, oRule, winProps)
        End If

        ' Any series other than 1 ends here with the empty string and no history entry.
        Return sResult
    End Function

    ''' <summary>
    ''' Builds a three-part ID from a fixed prefix, a looked-up color code and a fixed suffix.
    ''' Example: if the lookup returns X, the steps give TH__, then TH__X, then TH__XCIBC; an empty
    ''' lookup result gives TH__CIBC.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case438_R67790(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC438) As String
        Dim sTempResult As String = String.Empty

        Dim sQuery As String = ""

        'Check 67789
        If True Then
            ' The first step sets rather than appends, so whatever rc held on entry is discarded;
            ' the history action is ValueSet for that reason.
            sTempResult = "TH__"
            rc = sTempResult
            ' Each history call receives rc after the update, so the log shows the running value
            ' at every step. The last argument repeats the literal for value rules and names the
            ' lookup for the lookup rule.
            AddHistoryLogEntryStandardValueRule(67789, rc,
                                                           AssemblyID, -1, PartID, -1,
                                                           BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TH__")

            'Update Bom Rule: 67791:

            '---Start Update Look Up Table Bom rule: 67791.
            oRule.SetMainProperties(67791, 0, 0, 438, 0, 0) 'BomRuleId, ParentHeaderId, ParentHeaderGroupId, SectionId, SourceTableId, LookupRuleId
            ' SetMainProperties just above stamps oRule with rule 67791 and section 438. This adds
            ' lookup 389 and target field 453, the same field ID later passed as text to
            ' LookupAttribute.
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified") 'LookupId, TargetFieldId, strLookupName
            ' The variable is evaluated through oRule, so it is attributed to rule 67791. The
            ' window's interior aluminum base color answer is the input, read under the CmpVarUse
            ' section.
            Dim strValue As String = CSRuleVariableValue(oRule,
                                                New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.CmpVarInput, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.eCmpVarUse, "Base Color", "Interior Aluminum Base Color"))
            ' DirectCast needs this instance to be a VSAPKLibrary at run time, otherwise an
            ' InvalidCastException is raised. The evaluated answer is looked up against field 453
            ' with both middle arguments empty.
            sTempResult = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(strValue, String.Empty, String.Empty, "453")
            ' Appends, so the TH__ prefix set by rule 67789 is kept in front of the color code.
            rc += sTempResult
            ' Logged as a lookup-table rule with ValueConcatenate, naming the lookup instead of a
            ' literal value.
            AddHistoryLogEntryLookupTableRule(67791, rc,
                                                       AssemblyID, -1, PartID, -1,
                                                       BomHistoryActions.ValueConcatenate, BomHistoryTargets.PartId, "Slider Aluminum Interior Color Code Simplified")
            '---End Update Look Up Table Bom rule: 67791
            'Update Bom Rule: 67792:
            sTempResult = "CIBC"
            ' The suffix is appended last, so it always ends the ID for series 1 windows in this
            ' case.
            rc += sTempResult
            AddHistoryLogEntryStandardValueRule(67792, rc,
                                                           AssemblyID, -1, PartID, -1,
                                                           BomHistoryActions.ValueConcatenate, BomHistoryTargets.PartId, "CIBC")
        End If

        ' rc is a ByVal copy; returning it is the only way the built string reaches the caller.
        Return rc
    End Function

    ''' <summary>
    ''' Case 439 gives a series 1 window the fixed ID TH__WVBWC through its companion function. Any
    ''' other series gets the empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case439(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC439(oCurrentWindow)

        'Closed case: 439
        If winProps.iSeriesID = 1 Then
            Return GetWindowPartIDValue_Case439_R67817(AssemblyID, PartID, sResult, oRule, winProps)
        End If

        ' Non-series-1 windows return here with the empty string.
        Return sResult
    End Function

    ''' <summary>
    ''' The If True check always passes, so the result depends only on the caller's series test. The
    ''' single step overwrites the incoming empty rc.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case439_R67817(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC439) As String
        Dim sTempResult As String = String.Empty

        'Check 67816
        If True Then
            sTempResult = "TH__WVBWC"
            rc = sTempResult
            ' Logged as ValueSet under rule 67816 with the new value.
            AddHistoryLogEntryStandardValueRule(67816, rc,
                                                           AssemblyID, -1, PartID, -1,
                                                           BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TH__WVBWC")

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 440 depends on both the series and the assembly. Only series 1 windows reach the
    ''' companion, and the companion fills the ID only for assembly 129.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case440(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC440(oCurrentWindow)

        'Closed case: 440
        If winProps.iSeriesID = 1 Then
            ' Example: series 1 with assembly 129 yields TSCREWBTI, while series 1 with assembly
            ' 126 yields the empty string.
            Return GetWindowPartIDValue_Case440_R67827(AssemblyID, PartID, sResult, oRule, winProps)
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Assembly 129 is the only assembly that produces a value. Any other assembly returns the rc
    ''' passed in, which the caller supplies empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case440_R67827(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC440) As String
        Dim sTempResult As String = String.Empty

        'Check 67826
        If AssemblyID = 129 Then

            sTempResult = "TSCREWBTI"
            rc = sTempResult
            ' The history entry is written only when the assembly matches, so other assemblies
            ' leave no trace for rule 67826.
            AddHistoryLogEntryStandardValueRule(67826, rc,
                                                           AssemblyID, -1, PartID, -1,
                                                           BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TSCREWBTI")

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Case 441 accepts two series, 1 and 18, and sets the same ID, T---GCSDPWS, for both without a
    ''' companion function.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case441(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        ' Here the result is built directly in sResult rather than in a companion's rc parameter.
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC441(oCurrentWindow)

        'Closed case: 441
        If (winProps.iSeriesID = 1 OrElse _
                winProps.iSeriesID = 18) Then

            sTempResult = "T---GCSDPWS"
            sResult = sTempResult
            ' The rule number logged, 67831, is not the case number; history ties the value to the
            ' rule that produced it.
            AddHistoryLogEntryStandardValueRule(67831, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "T---GCSDPWS")

        End If


        ' Series other than 1 and 18 return the empty string with no history entry.
        Return sResult
    End Function

    ''' <summary>
    ''' Case 442 gives series 1 windows T---GFBTI under rule 67838; every other series returns
    ''' empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case442(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC442(oCurrentWindow)

        'Closed case: 442
        If winProps.iSeriesID = 1 Then

            sTempResult = "T---GFBTI"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67838, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "T---GFBTI")

        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 443 has no series or assembly test. The If True branch runs on every call, so every
    ''' window gets ASTAPLE1-BTR, and no WindowInfo is built.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case443(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty

        If True Then

            sTempResult = "ASTAPLE1-BTR"
            sResult = sTempResult
            ' Because the branch is unconditional, rule 85619 is logged on every call.
            AddHistoryLogEntryStandardValueRule(85619, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "ASTAPLE1-BTR")

        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 434 gives series 1 windows T---GFBOT under rule 67762; other series return empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case434(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC434(oCurrentWindow)

        'Closed case: 434
        If winProps.iSeriesID = 1 Then

            sTempResult = "T---GFBOT"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67762, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "T---GFBOT")

        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 435 sends series 1 windows to the companion, which picks a screw part by assembly ID.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case435(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC435(oCurrentWindow)

        'Closed case: 435
        If winProps.iSeriesID = 1 Then
            Return GetWindowPartIDValue_Case435_R67824(AssemblyID, PartID, sResult, oRule, winProps)
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' The two assembly checks are separate Ifs, but they cannot both match because AssemblyID
    ''' holds one value. Example: 126 gives TSCREWTVT, 129 gives TSCREWBTE, and any other assembly
    ''' returns the empty rc passed in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case435_R67824(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC435) As String
        Dim sTempResult As String = String.Empty

        'Check 67763
        If AssemblyID = 126 Then

            sTempResult = "TSCREWTVT"
            rc = sTempResult
            AddHistoryLogEntryStandardValueRule(67763, rc,
                                                           AssemblyID, -1, PartID, -1,
                                                           BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TSCREWTVT")

        End If

        'Check 67825
        If AssemblyID = 129 Then

            ' This step overwrites rather than appends. For assembly 129 the earlier branch was
            ' skipped, so this is the only history entry written.
            sTempResult = "TSCREWBTE"
            rc = sTempResult
            AddHistoryLogEntryStandardValueRule(67825, rc,
                                                           AssemblyID, -1, PartID, -1,
                                                           BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TSCREWBTE")
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Case 411 picks an exterior part ID by series. Rule 80146 then may override the series 18
    ''' value based on the frame vintage answer.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case411(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC411(oCurrentWindow)

        'Closed case: 411
        If winProps.iSeriesID = 1 Then
            ' This is the series 1 result. All later checks require series 18, so this value is
            ' final for series 1.
            sTempResult = "TH__APBTE"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67783, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TH__APBTE")
        End If
        If winProps.iSeriesID = 18 Then
            ' Series 18 baseline, kept only if the vintage answer is neither Insulbar Frame nor
            ' Unanswered.
            sTempResult = "LH__ANEBT3"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(68298, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "LH__ANEBT3")
        End If

        'Update Bom Rule: 80146:
        oRule.SetMainProperties(80146, 0, 0, 411, 0, 0) 'BomRuleId, ParentHeaderId, ParentHeaderGroupId, SectionId, SourceTableId, LookupRuleId
        ' AndAlso short-circuits, so the vintage answer is evaluated only for series 18. OrElse
        ' evaluates it a second time only when the first result was not Insulbar Frame. oRule was
        ' stamped with rule 80146 just before, and the answer is read under the CmpVarDefault
        ' section.
        If (winProps.iSeriesID = 18 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.CmpVarInput, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.eCmpVarDefault, "Frame", "Luma Frame Vintage")) = "Insulbar Frame") OrElse _
                (winProps.iSeriesID = 18 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.CmpVarInput, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.eCmpVarDefault, "Frame", "Luma Frame Vintage")) = "Unanswered") Then
            ' This overwrites the series 18 baseline. Example: series 18 with Unanswered logs
            ' 68298, then 80146, and returns LH__ACEBT-I; series 18 with any other answer returns
            ' LH__ANEBT3.
            sTempResult = "LH__ACEBT-I"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(80146, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "LH__ACEBT-I")
        End If

        ' Series other than 1 and 18 fall through every test and return the empty string, even
        ' though SetMainProperties has still run on oRule.
        Return sResult
    End Function

    ''' <summary>
    ''' Case 412 has the same structure as case 411 on the interior side. Series 1 gets TH__APBTI;
    ''' series 18 starts at LH__ANIBT3, and rule 80145 may replace that with LH__ACIBT-I.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case412(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC412(oCurrentWindow)

        'Closed case: 412
        If winProps.iSeriesID = 1 Then
            sTempResult = "TH__APBTI"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67784, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TH__APBTI")
        End If
        If winProps.iSeriesID = 18 Then
            sTempResult = "LH__ANIBT3"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(68297, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "LH__ANIBT3")
        End If

        'Update Bom Rule: 80145:
        oRule.SetMainProperties(80145, 0, 0, 412, 0, 0) 'BomRuleId, ParentHeaderId, ParentHeaderGroupId, SectionId, SourceTableId, LookupRuleId
        ' This is the same two-step vintage test as case 411, evaluated through oRule stamped with
        ' rule 80145.
        If (winProps.iSeriesID = 18 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.CmpVarInput, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.eCmpVarDefault, "Frame", "Luma Frame Vintage")) = "Insulbar Frame") OrElse _
                (winProps.iSeriesID = 18 AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.CmpVarInput, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.eCmpVarDefault, "Frame", "Luma Frame Vintage")) = "Unanswered") Then
            ' Replaces LH__ANIBT3, so a matching series 18 window logs two ValueSet entries and
            ' returns LH__ACIBT-I.
            sTempResult = "LH__ACIBT-I"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(80145, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "LH__ACIBT-I")
        End If

        ' Series other than 1 and 18 return empty.
        Return sResult
    End Function

    ''' <summary>
    ''' Case 410 sets a sill cap ID for series 1 directly. Series 18 goes to a companion that builds
    ''' the ID from a prefix and suffixes chosen by the vintage answer.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case410(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC410(oCurrentWindow)

        'Closed case: 410
        If winProps.iSeriesID = 1 Then
            sTempResult = "TH__SILLCAP"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67785, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TH__SILLCAP")
        End If
        If winProps.iSeriesID = 18 Then
            ' A window has one series ID, so sResult is still empty when a series 18 window gets
            ' here; the companion's return value becomes this function's result.
            Return GetWindowPartIDValue_Case410_R68301(AssemblyID, PartID, sResult, oRule, winProps)
        End If


        ' Reached by series 1, which returns TH__SILLCAP, and by every series other than 18, which
        ' returns empty.
        Return sResult
    End Function

    ''' <summary>
    ''' Builds LH__ followed by suffixes chosen from the frame vintage answer. Example: Insulbar
    ''' Frame or Unanswered gives LH__KCTHB-I, Pre August 2017 gives LH__WVTHB-N, and any other
    ''' answer leaves LH__.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case410_R68301(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC410) As String
        Dim sTempResult As String = String.Empty

        'Check 68299
        If True Then

            ' The unconditional prefix replaces the incoming rc, so the later steps append to
            ' LH__.
            sTempResult = "LH__"
            rc = sTempResult
            AddHistoryLogEntryStandardValueRule(68299, rc,
                                                           AssemblyID, -1, PartID, -1,
                                                           BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "LH__")
        End If

        'Update Bom Rule: 81980:
        oRule.SetMainProperties(81980, 0, 0, 410, 0, 0) 'BomRuleId, ParentHeaderId, ParentHeaderGroupId, SectionId, SourceTableId, LookupRuleId
        ' The answer is read through oRule stamped with rule 81980. When it equals Insulbar Frame,
        ' the second evaluation is skipped.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.CmpVarInput, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.eCmpVarDefault, "Frame", "Luma Frame Vintage")) = "Insulbar Frame") OrElse _
                (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.CmpVarInput, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.eCmpVarDefault, "Frame", "Luma Frame Vintage")) = "Unanswered") Then
            sTempResult = "KCTHB-I"
            ' Appends, and the log records ValueConcatenate, because the LH__ prefix stays in
            ' front.
            rc += sTempResult
            AddHistoryLogEntryStandardValueRule(81980, rc,
                                                       AssemblyID, -1, PartID, -1,
                                                       BomHistoryActions.ValueConcatenate, BomHistoryTargets.PartId, "KCTHB-I")

        End If

        'Update Bom Rule: 81979:
        oRule.SetMainProperties(81979, 0, 0, 410, 0, 0) 'BomRuleId, ParentHeaderId, ParentHeaderGroupId, SectionId, SourceTableId, LookupRuleId
        ' oRule is restamped with rule 81979 before this separate evaluation of the same answer.
        ' This test is its own If, not an Else of the previous one.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.CmpVarInput, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.eCmpVarDefault, "Frame", "Luma Frame Vintage")) = "Pre August 2017" Then
            sTempResult = "WVTHB-N"
            rc += sTempResult
            AddHistoryLogEntryStandardValueRule(81979, rc,
                                                       AssemblyID, -1, PartID, -1,
                                                       BomHistoryActions.ValueConcatenate, BomHistoryTargets.PartId, "WVTHB-N")

        End If


        ' The returned value is the prefix plus whichever suffixes matched.
        Return rc
    End Function

    ''' <summary>
    ''' Case 409 is unconditional: every window gets TH__ACBFE, logged under rule 84375, and no
    ''' WindowInfo is built.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case409(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty

        'Closed case: 409
        If True Then

            sTempResult = "TH__ACBFE"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(84375, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TH__ACBFE")

        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 430 is unconditional: every window gets T---WFVTG under rule 67734.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case430(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty

        'Closed case: 430
        If True Then

            sTempResult = "T---WFVTG"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67734, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "T---WFVTG")

        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 429 is unconditional, giving T---WFVWD under rule 67735; it differs from case 430 only
    ''' in the literal and the rule number.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case429(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty

        'Closed case: 429
        If True Then

            sTempResult = "T---WFVWD"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67735, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "T---WFVWD")

        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 432 always sets RSCREWRPA first, and series 18 then overwrites it with ASCREWTPA.
    ''' Series 18 therefore logs two ValueSet entries and returns ASCREWTPA, while every other
    ''' series returns RSCREWRPA.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case432(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC432(oCurrentWindow)

        'Closed case: 432
        If True Then
            ' This baseline applies to every series, so this case never returns the empty string.
            sTempResult = "RSCREWRPA"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67738, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "RSCREWRPA")
        End If
        ' This check must come after the unconditional one for the series 18 value to win.
        If winProps.iSeriesID = 18 Then
            sTempResult = "ASCREWTPA"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(68250, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "ASCREWTPA")
        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 431 gives series 1 windows TSCREWTVT under rule 67740, the same literal that case 435
    ''' sets for assembly 126.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case431(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC431(oCurrentWindow)

        'Closed case: 431
        If winProps.iSeriesID = 1 Then

            sTempResult = "TSCREWTVT"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67740, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "TSCREWTVT")

        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 433 gives both series 1 and series 18 ASCREWTPA under rule 68249; other series return
    ''' empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case433(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC433(oCurrentWindow)

        'Closed case: 433
        If (winProps.iSeriesID = 18 OrElse _
                winProps.iSeriesID = 1) Then
            sTempResult = "ASCREWTPA"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(68249, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "ASCREWTPA")
        End If


        Return sResult
    End Function

    ''' <summary>
    ''' Case 436 gives series 1 windows T---GFTOP under rule 67761; other series return empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case436(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sResult As String = String.Empty
        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTempResult As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC436(oCurrentWindow)

        'Closed case: 436
        If winProps.iSeriesID = 1 Then

            sTempResult = "T---GFTOP"
            sResult = sTempResult
            AddHistoryLogEntryStandardValueRule(67761, sResult,
                                               AssemblyID, -1, PartID, -1,
                                               BomHistoryActions.ValueSet, BomHistoryTargets.PartId, "T---GFTOP")

        End If


        ' The empty string here means no rule applied for this window's series.
        Return sResult
    End Function

End Class
