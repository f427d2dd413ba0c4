' Picks one part code string for a window by running a fixed series of rule blocks in order
' against that window's configuration answers. A matching block writes its code into the running
' result, and no block returns early, so a later match overwrites an earlier one: the last match
' wins, and an empty string comes back when nothing matches. A window info object built fresh for
' each call holds the answers and lazily caches one custom DecLite condition. Most glass-family
' branches match only while that condition is False. A shared rule object is re-pointed to each
' block's rule number before that block reads variables, and every match writes a history log
' entry under the same number.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Script for 'BillOfMaterials' LookupClass (PartID's Lookup Routines 1551-1600)."

    'Returns the Window Part IDs
    Private Function GetWindowPartIDValue_Case155(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' sResult starts empty and is only ever replaced by a matching block, so a call with no
        ' match returns String.Empty rather than Nothing. Each block assigns it outright instead
        ' of appending, which is why the order of the blocks below decides the outcome when
        ' several of them match.
        Dim sResult As String = String.Empty
        ' w is just another reference to SourceWindow. Its members are read straight away, so a
        ' Nothing window fails here with a NullReferenceException before any rule is evaluated.
        Dim w As AWindow = SourceWindow
        Dim Wrapping As MIREVELWrapping = Nothing
        Dim gApp As AGrilleApp = Nothing
        ' The wrapping and grille app come from the window itself, so bomR describes the same
        ' window that wi_1551 and LRAttr_1551 are built from.
        Wrapping = w.ParentWrapping
        gApp = w.Grilleapp
        ' One BOMRule instance is shared by every block. Its window, wrapping and grille app are
        ' set once here, and afterwards only its main properties change from block to block.
        Dim bomR As New BOMRule
        bomR.Window = w
        bomR.Wrapping = Wrapping
        bomR.GrilleApp = gApp


        ' Holds the code of the block that just matched until it is copied into sResult.
        Dim sTempResult As String = String.Empty
        ' Reused by every block. Each block recomputes it from scratch at its start, and within a
        ' block each further alternative is tried only while it is still False.
        Dim gotOne As Boolean
        ' All answers read below come from this instance. Because it is created anew on every
        ' call, the custom condition cached on it does not carry over from one call of this method
        ' to the next.
        Dim wi_1551 As New WindowInfo_WNPC155(w)
        ' Tied to the source window and assembly, this same instance is the argument to both the
        ' custom condition and the custom value function.
        Dim LRAttr_1551 As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The flag pair is a lazy cache. While the not-set flag is True, the condition is
        ' evaluated, stored and the flag cleared. Nothing in this method sets the flag back to
        ' True, so every later guard of the same shape reads the stored value without calling
        ' CustomCondition again.
        If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
            wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
            ' Clearing the flag after storing the value is what makes the later guards skip the
            ' evaluation. If this line were dropped, the condition would be re-run by every
            ' matching branch below.
            wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
        End If
        ' Unlike the guarded branches further down, this step succeeds when the condition is True.
        gotOne = wi_1551.CF_IsDecLiteInTrackPoint
        If gotOne Then
            ' The custom value is taken as returned, with no empty check. It is logged under 47504
            ' through the custom-function log call rather than the standard-value one. It is only
            ' provisional, because any later matching block replaces it.
            sTempResult = CustomBOMValue("GetDecLiteCode", New CustomBOMValueParam(LRAttr_1551))
            sResult = sTempResult
            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryCustomFunctionRule(47504, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "GetDecLiteCode")
        End If

        'Begin Rule Part ID 1551

        bomR.SetMainProperties(49581, 0, 0, 155, 0, 0)


        ' Rule 1551 tries up to five alternatives in turn. The first four compare the door family
        ' (for any product type other than Sidelite) or the sidelite family (for Sidelite only)
        ' against exact Vitre-Art names. AndAlso short-circuits, so the answer lookup is skipped
        ' when the product type test already fails.
        gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Vitre-Art Quick Ship Glass")
        ' A family match alone is not enough. The inner step turns gotOne back to False when the
        ' DecLite condition is True, so the next alternative is still tried.
        If gotOne Then
            If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
            End If
            ' The first = assigns and the second compares. gotOne therefore ends up True exactly
            ' when the cached condition is False.
            gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
        End If
        ' Reached when the previous alternative failed, either because the family differed or
        ' because the DecLite condition was True.
        If Not gotOne Then
            gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Vitre-Art Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            ' Sidelite windows are judged on the sidelite panel's glass family question instead of
            ' the door panel's.
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Vitre-Art Quick Ship Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Vitre-Art Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        ' The Header alternative has no DecLite check and only needs the door family to contain
        ' "Vitre", ignoring case. The IsNullOrEmpty test, joined by AndAlso, stops IndexOf from
        ' running on a missing answer. Example: take a Header whose door family is "Vitre-Art
        ' Quick Ship Glass" and whose DecLite condition is True. It fails the first alternative,
        ' then matches here at index 0, so VitreArt_PTO replaces the GetDecLiteCode result.
        If Not gotOne Then gotOne = (wi_1551.iPType = ProductTypes.Header) _
            AndAlso (Not String.IsNullOrEmpty(CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")))) _
            AndAlso (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")).IndexOf("Vitre", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' Every alternative of a block yields the same code, so the order of the alternatives only
        ' affects which one is tested first, never the value. The log entry uses the number passed
        ' to SetMainProperties for this block.
        If gotOne Then
            sTempResult = "VitreArt_PTO"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(49581, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "VitreArt_PTO")

        End If

        'Begin Rule Part ID 1552

        bomR.SetMainProperties(66337, 0, 0, 155, 0, 0)

        ' Rule 1552 follows the same shape for the ODL family. Only the Complete Line name is
        ' listed, once for the door and once for the sidelite.
        gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "ODL Complete Line Glass")
        If gotOne Then
            If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
            End If
            gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
        End If
        ' Sidelite branch of rule 1552. It is still gated on the cached DecLite condition being
        ' False.
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "ODL Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        ' The Vitre-Art, Verre, Trimlite, Novatech and Specialty Header tests search for the brand
        ' anywhere in the answer. This test instead requires the answer to start with "ODL",
        ' ignoring case. "ODL Complete Line Glass" passes; a name with ODL only later in the text
        ' would not.
        If Not gotOne Then gotOne = (wi_1551.iPType = ProductTypes.Header) _
            AndAlso (Not String.IsNullOrEmpty(CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")))) _
            AndAlso (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")).StartsWith("ODL", StringComparison.InvariantCultureIgnoreCase))
        ' This block runs after rule 1551 and the DecLite step, so a match here overwrites any
        ' code they set.
        If gotOne Then
            sTempResult = "ODL_PTO"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(66337, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "ODL_PTO")

        End If

        'Begin Rule Part ID 1553

        bomR.SetMainProperties(88103, 0, 0, 155, 0, 0)

        ' Rule 1553 repeats the pattern for the single Fusion Complete Line family, for both the
        ' door and the sidelite question.
        gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Fusion Complete Line Glass")
        If gotOne Then
            If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
            End If
            gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Fusion Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        ' Like the ODL test, this is a case-insensitive prefix match. "Fusion Complete Line Glass"
        ' starts with "FUSION" once case is ignored, so a Header with that door family matches
        ' even when the DecLite condition is True.
        If Not gotOne Then gotOne = (wi_1551.iPType = ProductTypes.Header) _
            AndAlso (Not String.IsNullOrEmpty(CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")))) _
            AndAlso (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")).StartsWith("FUSION", StringComparison.InvariantCultureIgnoreCase))
        If gotOne Then
            sTempResult = "FUSION_PTO"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(88103, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "FUSION_PTO")

        End If

        'Begin Rule Part ID 1554

        bomR.SetMainProperties(47514, 0, 0, 155, 0, 0)

        ' Rule 1554 covers both Verre Select names: Quick Ship and Complete Line. They are checked
        ' first for non-sidelite door answers, then for Sidelite windows. Each still requires the
        ' DecLite condition to be False.
        gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Verre Quick Ship Select")
        If gotOne Then
            If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
            End If
            gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Verre Complete Line Select")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        ' The sidelite alternatives of this block are reached only when neither door alternative
        ' produced a match.
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Verre Quick Ship Select")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Verre Complete Line Select")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        ' This is a substring test for "Verre", ignoring case. "Verre Quick Ship Select" matches
        ' at index 0, while the Vitre-Art names do not contain "Verre" and so cannot reach
        ' VerreSelect_PTO through this test.
        If Not gotOne Then gotOne = (wi_1551.iPType = ProductTypes.Header) _
            AndAlso (Not String.IsNullOrEmpty(CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")))) _
            AndAlso (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")).IndexOf("Verre", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If gotOne Then
            sTempResult = "VerreSelect_PTO"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(47514, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "VerreSelect_PTO")

        End If

        'Begin Rule Part ID 1555

        bomR.SetMainProperties(47518, 0, 0, 155, 0, 0)

        ' Rule 1555 lists Trimlite Complete Line before Quick Ship, the reverse of the other
        ' blocks. Since both produce Trimlite_PTO, the order changes nothing in the result.
        gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Trimlite Complete Line Glass")
        If gotOne Then
            If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
            End If
            gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Trimlite Quick Ship Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Trimlite Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Trimlite Quick Ship Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        ' A substring match on "Trimlite", ignoring case, for Header windows, with the same
        ' null-or-empty guard ahead of IndexOf.
        If Not gotOne Then gotOne = (wi_1551.iPType = ProductTypes.Header) _
            AndAlso (Not String.IsNullOrEmpty(CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")))) _
            AndAlso (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")).IndexOf("Trimlite", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If gotOne Then
            sTempResult = "Trimlite_PTO"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(47518, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "Trimlite_PTO")

        End If

        'Begin Rule Part ID 1556

        bomR.SetMainProperties(47522, 0, 0, 155, 0, 0)

        ' Rule 1556 applies the same four DecLite-gated family comparisons to the two Novatech
        ' names.
        gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Novatech Quick Ship Glass")
        If gotOne Then
            If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
            End If
            gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Novatech Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Novatech Quick Ship Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Novatech Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        ' A Header whose door family contains "Novatech" in any case gets Novatech_PTO, regardless
        ' of the DecLite condition.
        If Not gotOne Then gotOne = (wi_1551.iPType = ProductTypes.Header) _
            AndAlso (Not String.IsNullOrEmpty(CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")))) _
            AndAlso (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")).IndexOf("Novatech", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If gotOne Then
            sTempResult = "Novatech_PTO"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(47522, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "Novatech_PTO")

        End If

        'Begin Rule Part ID 1557

        bomR.SetMainProperties(84706, 0, 0, 155, 0, 0)

        ' Rule 1557 does the same for the two Specialty family names. It is the last of the
        ' glass-family blocks.
        gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Specialty Quick Ship Glass")
        If gotOne Then
            If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
            End If
            gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType <> ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")) = "Specialty Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Specialty Quick Ship Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        If Not gotOne Then
            gotOne = (wi_1551.iPType = ProductTypes.Sidelite) AndAlso
                (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "Specialty Complete Line Glass")
            If gotOne Then
                If wi_1551.CFNotSet_IsDecLiteInTrackPoint Then
                    wi_1551.CF_IsDecLiteInTrackPoint = CustomCondition("IsDecLiteInTrackPoint", New CustomBOMValueConditionParam(LRAttr_1551))
                    wi_1551.CFNotSet_IsDecLiteInTrackPoint = False
                End If
                gotOne = wi_1551.CF_IsDecLiteInTrackPoint = False
            End If
        End If
        ' A substring match on "Specialty", ignoring case. For a Header, whichever of these brand
        ' tests matches last in block order sets the result.
        If Not gotOne Then gotOne = (wi_1551.iPType = ProductTypes.Header) _
            AndAlso (Not String.IsNullOrEmpty(CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")))) _
            AndAlso (CSRuleVariableValue(bomR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Unknown, "Door Panel", "Door Glass Family")).IndexOf("Specialty", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' Past this point the blocks no longer look at glass family brands. They key on the ODL
        ' glass name, size and energetic glass answers instead.
        If gotOne Then
            sTempResult = "Specialty_PTO"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(84706, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "Specialty_PTO")

        End If

        'Begin Rule Part ID 1558

        bomR.SetMainProperties(73423, 0, 0, 155, 0, 0)

        ' Rule 1558's door alternative checks no product type, no glass family and no DecLite
        ' condition. All three door answers must equal the listed values. Example: a door with ODL
        ' Glass Name "Light-Touch Enclosed Blinds", Glass Size "22 x 36" and Energetic Glass "Low
        ' E/Argon" ends with O-2236-INBL-EN, whatever an earlier block chose.
        gotOne = (CSRuleVariableValue(bomR, New RuleVariable("QV5_DoorPanel_ODLGlassNameAnswer", RuleVariableTypes.Question, wi_1551.QV5_DoorPanel_ODLGlassNameAnswer, RuleSections.Unknown, "Door Panel", "ODL Glass Name")) = "Light-Touch Enclosed Blinds") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV6_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Question, wi_1551.QV6_DoorPanel_GlassSizeAnswer, RuleSections.Unknown, "Door Panel", "Glass Size")) = "22 x 36") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV7_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.Question, wi_1551.QV7_DoorPanel_EnergeticGlassAnswer, RuleSections.Unknown, "Door Panel", "Energetic Glass")) = "Low E/Argon")
        ' The sidelite alternative also needs the sidelite family to be "ODL Complete Line Glass".
        ' It does not test that the window is a Sidelite, so it is judged on the sidelite answers
        ' whatever the product type.
        If Not gotOne Then gotOne = (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "ODL Complete Line Glass") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV8_SidelitePanel_SideliteODLGlassNameAnswer", RuleVariableTypes.Question, wi_1551.QV8_SidelitePanel_SideliteODLGlassNameAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite ODL Glass Name")) = "Light-Touch Enclosed Blinds") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Question, wi_1551.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Size")) = "22 x 36") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV10_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.Question, wi_1551.QV10_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Energetic Glass")) = "Low E/Argon")
        ' Example: a Header with door family "ODL Complete Line Glass" first gets ODL_PTO from
        ' rule 1552. If its door answers also meet this rule, that code is then replaced here, and
        ' both matches are logged.
        If gotOne Then
            sTempResult = "O-2236-INBL-EN"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(73423, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "O-2236-INBL-EN")

        End If

        'Begin Rule Part ID 1559

        bomR.SetMainProperties(73424, 0, 0, 155, 0, 0)

        ' Rule 1559 mirrors 1558 with size "20 x 64". The two door alternatives cannot both hold,
        ' because the door size has one value. A door matching 1558 together with a sidelite
        ' matching 1559 can both hold, however, and then this block's code wins because it runs
        ' last.
        gotOne = (CSRuleVariableValue(bomR, New RuleVariable("QV5_DoorPanel_ODLGlassNameAnswer", RuleVariableTypes.Question, wi_1551.QV5_DoorPanel_ODLGlassNameAnswer, RuleSections.Unknown, "Door Panel", "ODL Glass Name")) = "Light-Touch Enclosed Blinds") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV6_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Question, wi_1551.QV6_DoorPanel_GlassSizeAnswer, RuleSections.Unknown, "Door Panel", "Glass Size")) = "20 x 64") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV7_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.Question, wi_1551.QV7_DoorPanel_EnergeticGlassAnswer, RuleSections.Unknown, "Door Panel", "Energetic Glass")) = "Low E/Argon")
        ' Like the sidelite alternative of rule 1558, this one needs the sidelite family, ODL
        ' glass name, size and energetic glass to match exactly. It runs only if the door
        ' alternative failed.
        If Not gotOne Then gotOne = (CSRuleVariableValue(bomR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wi_1551.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Family")) = "ODL Complete Line Glass") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV8_SidelitePanel_SideliteODLGlassNameAnswer", RuleVariableTypes.Question, wi_1551.QV8_SidelitePanel_SideliteODLGlassNameAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite ODL Glass Name")) = "Light-Touch Enclosed Blinds") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV9_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Question, wi_1551.QV9_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Glass Size")) = "20 x 64") AndAlso
               (CSRuleVariableValue(bomR, New RuleVariable("QV10_SidelitePanel_SideliteEnergeticGlassAnswer", RuleVariableTypes.Question, wi_1551.QV10_SidelitePanel_SideliteEnergeticGlassAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Energetic Glass")) = "Low E/Argon")
        ' This is the final overwrite point. Nothing after it changes sResult.
        If gotOne Then
            sTempResult = "O-2064-INBL-EN"
            sResult = sTempResult

            'Add the "Used Bom History Log entry" since we used the result.
            AddHistoryLogEntryStandardValueRule(73424, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.FoundRule, BomHistoryTargets.BomIDNumber, "O-2064-INBL-EN")

        End If

        ' The value returned comes from the last block that matched, or is String.Empty if none
        ' did. One call can write several FoundRule history entries, one for each matching block,
        ' even though only the last value is returned.
        Return sResult

    End Function

#End Region

End Class
