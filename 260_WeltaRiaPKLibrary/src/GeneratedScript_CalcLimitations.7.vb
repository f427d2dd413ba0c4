' Checks one window's configuration answers against a fixed series of rules. Each rule either
' appends limitation entries to SourceCommon.LimitationErrors or passes the same six argument
' objects to another ApplyRuleBasedLimitations_R method of this class. A rule builds a Boolean
' from clauses joined with AndAlso. Nearly every answer comparison also requires its question to
' be visible, and alternatives of a rule are tried one after another under If Not ans. Custom
' conditions are requested from CustomCondition only after a rule's plain clauses pass. Their
' results are cached on winProps behind CFNotSet_ flags, so later rules in the same pass reuse
' them instead of calling again.
Imports WeltaRia.CommonLibrary.CPQStringFunctions
Imports WeltaRia.CommonLibrary

Partial Public Class GeneratedScript_CalcLimitations
Inherits NonCS_CalcLimitations

#Region " Generated Rule-Based Code "

''' <summary>
''' Evaluates every rule in turn for the window described by winProps and returns nothing. Results
''' leave only through SourceCommon.LimitationErrors, through the CF_ and CFNotSet_ fields written
''' on winProps, and through whatever the delegated R methods do. gaProps is never read here; it is
''' only forwarded to those methods. Each rule starts with a fresh assignment to ans, so a True left
''' by one rule never carries into the next.
''' </summary>
<JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_S4( _
        ByVal SourceCommon As MIREVELCommon _
        , ByVal gaProps As GeneratedScript_CalcLimitations.GrilleAppInfo_LIM _
        , ByVal wrapProps As GeneratedScript_CalcLimitations.WrapInfo_LIM _
        , ByVal winProps As GeneratedScript_CalcLimitations.WindowInfo_LIM _
        , ByVal wsProps As GeneratedScript_CalcLimitations.WindowSetInfo_LIM _
        , ByVal wgProps As GeneratedScript_CalcLimitations.WindowGroupInfo_LIM)

        ' Holds the limitation just built. Every use follows directly after its own
        ' CreateLimitation assignment, so no object from an earlier rule is added by mistake.
        Dim l As WeltaRia.Limitations
        ' Result of the rule being evaluated right now. Because clauses are joined with AndAlso,
        ' the remaining comparisons and IsVisible calls of an alternative are skipped once ans is
        ' False. Repeating the test under If Not ans gives an OR between alternatives.
        Dim ans As Boolean


        ' First alternative for message 62797: the custom jamb overall width must be strictly
        ' above 10.5. A value of exactly 10.5 fails and 10.75 passes. Pairing the value test with
        ' IsVisible means a width left on a hidden question never counts.
        ans = (winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 10.5) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

        ' A Handicapped sill is required by every alternative of this rule, each time on a visible
        ' sill type question.
        ans = ans AndAlso
            winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso
            Me.IsVisible(winProps.Q56_Frame_SillType)

        ' In this first alternative Q26 must still be Unanswered. No swing orientation is checked
        ' here, so Inswing and Outswing units both qualify.
        ans = ans AndAlso
            winProps.QV26_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso
            Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ' The IsFrench condition is requested only when the answer clauses already hold, which
        ' avoids the CustomCondition call for windows this rule cannot flag. CFNotSet_IsFrench
        ' gates the call: while it is True the condition is computed and stored in CF_IsFrench.
        ' After that, every later rule in this method reads the stored value.
        If ans Then
            If winProps.CFNotSet_IsFrench Then
                ' The window group, wrap, window set and window objects are bundled into one
                ' parameter object so CustomCondition receives the full context of this window
                ' under the condition name "IsFrench".
                winProps.CF_IsFrench = CustomCondition( _
                                                    "IsFrench", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                ' Cleared only after CF_IsFrench has been assigned. If CustomCondition throws, the
                ' flag stays True, so the next request computes the condition again instead of
                ' reading a value that was never set.
                winProps.CFNotSet_IsFrench = False
            End If
            ' The cached condition replaces the clause result, so an alternative succeeds only
            ' when both the answers match and IsFrench holds.
            ans = winProps.CF_IsFrench
        End If

        ' Second alternative, tried only when the first failed. It is the same test with Q26 equal
        ' to None. Q26 cannot hold both Unanswered and None, so at most one of the first three
        ' alternatives gets past its answer clauses.
        If Not ans Then

            ans = (winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 10.5) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ' Only the Q26 value differs from the first alternative. The width and sill clauses
            ' are restated because ans was overwritten with False.
            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "None" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition( _
                                                        "IsFrench", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ans = winProps.CF_IsFrench
            End If

        End If

        ' Third alternative, with Q26 equal to Nail Fin Only. Together with the two above, it
        ' covers those three Q26 answers with no swing orientation test.
        If Not ans Then

            ans = (winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 10.5) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition( _
                                                        "IsFrench", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ans = winProps.CF_IsFrench
            End If

        End If

        ' Fourth alternative, covering every other Q26 answer but only for Outswing units.
        ' Example: Outswing, width 11, Handicapped sill and any visible Q26 answer outside the
        ' three named values passes the clauses. The same unit set to Inswing fails here and is
        ' left to the 62796 and 62798 rules below.
        If Not ans Then

            ans = winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 10.5) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ' These three inequality clauses exclude exactly the answers accepted by the first
            ' three alternatives, so the four alternatives never overlap on Q26. Each clause
            ' repeats the same IsVisible call, and a hidden Q26 fails at the first one.
            ans = ans AndAlso
                (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            ans = ans AndAlso
                (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            ans = ans AndAlso
                (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            ' By this point IsFrench may already be cached from an earlier alternative. In that
            ' case this line only reads the stored result.
            If ans Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition( _
                                                        "IsFrench", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ans = winProps.CF_IsFrench
            End If

        End If

        ' Message 62797 is raised at SalesOrder level as a System limitation and is attached to
        ' the sill type question.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_62797(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.Q56_Frame_SillType)

            ' Lists every question this rule can read, including swing orientation, even though
            ' only the fourth alternative tests it.
            l.SetSourceWindowQuestions(winProps.Q56_Frame_SillType, winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric, winProps.Q26_Frame_BrickmouldorNailFin, winProps.Q20_UnitType_SwingOrientation)

            ' Appends only when no equal entry is already in the list, so a second pass over the
            ' same SourceCommon does not duplicate it. The same guard follows every
            ' CreateLimitation in this method.
            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 62796: Inswing, custom jamb width strictly above 9.25, Handicapped
        ' sill, and a Q26 answer other than Unanswered, None or Nail Fin Only, confirmed by
        ' IsEnglish. Example: Inswing with width 10 passes here, while an Outswing unit at 10
        ' would fail the 10.5 limit of the 62797 rule.
        ans = winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
            Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

        ans = ans AndAlso
            (winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 9.25) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

        ans = ans AndAlso
            winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso
            Me.IsVisible(winProps.Q56_Frame_SillType)

        ' As in the fourth 62797 alternative, the three inequalities mean Q26 is visible and holds
        ' any answer except those three values.
        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ' IsEnglish is cached separately from IsFrench, under its own CFNotSet_IsEnglish flag, so
        ' fetching one never marks the other as computed.
        If ans Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition( _
                                                    "IsEnglish", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ' The first rule that needs IsEnglish stores it here. Later English rules in this
            ' method read CF_IsEnglish without calling CustomCondition.
            ans = winProps.CF_IsEnglish
        End If

        ' Raised at SalesOrder level and attached to the sill type question, like 62797.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_62796(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.Q56_Frame_SillType)

            ' Same four source questions as 62797, listed in a different order.
            l.SetSourceWindowQuestions(winProps.Q56_Frame_SillType, winProps.Q20_UnitType_SwingOrientation, winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric, winProps.Q26_Frame_BrickmouldorNailFin)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 62798 repeats the 62796 clauses word for word but requires IsFrench
        ' instead. A window passing these clauses gets both messages only if both custom
        ' conditions return True.
        ans = winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
            Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

        ans = ans AndAlso
            (winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 9.25) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

        ans = ans AndAlso
            winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso
            Me.IsVisible(winProps.Q56_Frame_SillType)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ' If the 62797 rule already computed IsFrench for this window, the value is read here with
        ' no second CustomCondition call.
        If ans Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition( _
                                                    "IsFrench", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ans = winProps.CF_IsFrench
        End If

        ' Same level, anchor question and source questions as 62796; only the message differs.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_62798(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.Q56_Frame_SillType)

            l.SetSourceWindowQuestions(winProps.Q56_Frame_SillType, winProps.Q20_UnitType_SwingOrientation, winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric, winProps.Q26_Frame_BrickmouldorNailFin)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 64351 applies only to the YM7700 base type in the NonPrimed
        ' configuration. It also needs Inswing, a custom jamb width strictly below 3.5625 and a
        ' Low Profile Sill. Example: width 3.5 passes, while 3.5625 fails the strict limit.
        ans = winProps.iBasePType = ProductTypes.YM7700 AndAlso
            winProps.iPConf = ProductConfigurations.NonPrimed AndAlso
            winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
            Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

        ans = ans AndAlso
            (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 3.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

        ans = ans AndAlso
            winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
            Me.IsVisible(winProps.Q56_Frame_SillType)

        ' The three inequalities together accept a visible Q26 holding any answer except
        ' Unanswered, None and Nail Fin Only.
        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ' Q25 is read only in this first alternative. The three retries below accept their Q26
        ' values whatever Q25 holds.
        ans = ans AndAlso
            winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Sill extended to sit brickmould" AndAlso
            Me.IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)

        ' IsEnglish may already be cached from the 62796 rule. If not, it is computed here for the
        ' first time.
        If ans Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition( _
                                                    "IsEnglish", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ans = winProps.CF_IsEnglish
        End If

        ' Second alternative of 64351, with Q26 Unanswered. The product, swing, width and sill
        ' clauses are restated because each alternative rebuilds ans from scratch.
        If Not ans Then

            ans = winProps.iBasePType = ProductTypes.YM7700 AndAlso
                winProps.iPConf = ProductConfigurations.NonPrimed AndAlso
                winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 3.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ' Matching Q26 exactly here excludes the first alternative's answers, so only one of
            ' the four alternatives can pass its answer clauses.
            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition( _
                                                        "IsEnglish", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ans = winProps.CF_IsEnglish
            End If

        End If

        ' Third alternative of 64351, with Q26 None and no Q25 requirement.
        If Not ans Then

            ans = winProps.iBasePType = ProductTypes.YM7700 AndAlso
                winProps.iPConf = ProductConfigurations.NonPrimed AndAlso
                winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 3.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "None" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition( _
                                                        "IsEnglish", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ans = winProps.CF_IsEnglish
            End If

        End If

        ' Fourth alternative of 64351, with Q26 Nail Fin Only and no Q25 requirement.
        If Not ans Then

            ans = winProps.iBasePType = ProductTypes.YM7700 AndAlso
                winProps.iPConf = ProductConfigurations.NonPrimed AndAlso
                winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 3.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition( _
                                                        "IsEnglish", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ans = winProps.CF_IsEnglish
            End If

        End If

        ' Raised at SalesOrder level and attached to the sill type question.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_64351(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.Q56_Frame_SillType)

            ' Q25 is listed as a source because the first alternative reads it, even when a later
            ' alternative caused the message.
            l.SetSourceWindowQuestions(winProps.Q56_Frame_SillType, winProps.Q20_UnitType_SwingOrientation, winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric, winProps.Q26_Frame_BrickmouldorNailFin, winProps.Q25_Frame_SillExtendedtositbrickmould)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 64352 mirrors 64351 clause for clause, with IsFrench in place of
        ' IsEnglish. Its four alternatives match the ones above one for one.
        ans = winProps.iBasePType = ProductTypes.YM7700 AndAlso
            winProps.iPConf = ProductConfigurations.NonPrimed AndAlso
            winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
            Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

        ans = ans AndAlso
            (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 3.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

        ans = ans AndAlso
            winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
            Me.IsVisible(winProps.Q56_Frame_SillType)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            (winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        ans = ans AndAlso
            winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Sill extended to sit brickmould" AndAlso
            Me.IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)

        ' IsFrench may already be cached from the 62797 or 62798 rules, so this often reads a
        ' stored value.
        If ans Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition( _
                                                    "IsFrench", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ans = winProps.CF_IsFrench
        End If

        ' The Q26 Unanswered retry, as in 64351 but confirmed by IsFrench.
        If Not ans Then

            ans = winProps.iBasePType = ProductTypes.YM7700 AndAlso
                winProps.iPConf = ProductConfigurations.NonPrimed AndAlso
                winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 3.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition( _
                                                        "IsFrench", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ans = winProps.CF_IsFrench
            End If

        End If

        ' The Q26 None retry for the French variant.
        If Not ans Then

            ans = winProps.iBasePType = ProductTypes.YM7700 AndAlso
                winProps.iPConf = ProductConfigurations.NonPrimed AndAlso
                winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 3.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "None" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition( _
                                                        "IsFrench", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ans = winProps.CF_IsFrench
            End If

        End If

        ' The Q26 Nail Fin Only retry for the French variant.
        If Not ans Then

            ans = winProps.iBasePType = ProductTypes.YM7700 AndAlso
                winProps.iPConf = ProductConfigurations.NonPrimed AndAlso
                winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 3.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition( _
                                                        "IsFrench", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ans = winProps.CF_IsFrench
            End If

        End If

        ' Same level, anchor question and source questions as 64351; only the message differs.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_64352(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.Q56_Frame_SillType)

            l.SetSourceWindowQuestions(winProps.Q56_Frame_SillType, winProps.Q20_UnitType_SwingOrientation, winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric, winProps.Q26_Frame_BrickmouldorNailFin, winProps.Q25_Frame_SillExtendedtositbrickmould)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 64353 raises the width limit to strictly below 4.5625. Every
        ' alternative needs Inswing, a Low Profile Sill and IsEnglish. The first alternative
        ' accepts any configuration other than NonPrimed, whatever the base type.
        ans = winProps.iPConf <> ProductConfigurations.NonPrimed AndAlso
            winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
            Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

        ' Example: width 4.5 passes and 4.5625 fails. A width of 3.5 can satisfy both this rule
        ' and the 3.5625 limit of 64351.
        ans = ans AndAlso
            (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 4.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

        ans = ans AndAlso
            winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
            Me.IsVisible(winProps.Q56_Frame_SillType)

        If ans Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition( _
                                                    "IsEnglish", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ans = winProps.CF_IsEnglish
        End If

        ' Second alternative: any base type other than YM7700. It runs whenever the first failed,
        ' including when the first reached IsEnglish and got False. In that case passing clauses
        ' here only read the same cached False again.
        If Not ans Then

            ans = (winProps.iBasePType <> ProductTypes.YM7700) AndAlso
                (winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing") AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 4.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            If ans Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition( _
                                                        "IsEnglish", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ans = winProps.CF_IsEnglish
            End If

        End If

        ' Third alternative: no product tests, only Q25 equal to Brickmould flush with the ground.
        ' A NonPrimed YM7700 unit can reach 64353 only this way. Example: YM7700, NonPrimed,
        ' Inswing, width 4, Low Profile Sill and Q25 flush with the ground passes. With Q25 set to
        ' Sill extended to sit brickmould, it fails all three alternatives.
        If Not ans Then

            ans = (winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing") AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 4.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                (winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill") AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ans = ans AndAlso
                (winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground") AndAlso
                Me.IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)

            If ans Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition( _
                                                        "IsEnglish", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ans = winProps.CF_IsEnglish
            End If

        End If

        ' Raised at SalesOrder level and attached to the sill type question.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_64353(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.Q56_Frame_SillType)

            ' Q26 is not a source here because none of the three alternatives reads it.
            l.SetSourceWindowQuestions(winProps.Q56_Frame_SillType, winProps.Q20_UnitType_SwingOrientation, winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric, winProps.Q25_Frame_SillExtendedtositbrickmould)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 64354 mirrors 64353 with IsFrench. The same three alternatives apply: a
        ' configuration other than NonPrimed, a base type other than YM7700, or Q25 flush with the
        ' ground.
        ans = winProps.iPConf <> ProductConfigurations.NonPrimed AndAlso
            winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing" AndAlso
            Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

        ans = ans AndAlso
            (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 4.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

        ans = ans AndAlso
            winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
            Me.IsVisible(winProps.Q56_Frame_SillType)

        If ans Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition( _
                                                    "IsFrench", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ans = winProps.CF_IsFrench
        End If

        ' If the first alternative already got False from IsFrench, a passing second alternative
        ' can only return that same cached False.
        If Not ans Then

            ans = (winProps.iBasePType <> ProductTypes.YM7700) AndAlso
                (winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing") AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 4.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            If ans Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition( _
                                                        "IsFrench", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ans = winProps.CF_IsFrench
            End If

        End If

        ' The Q25 flush-with-the-ground alternative, with no product tests.
        If Not ans Then

            ans = (winProps.QV20_UnitType_SwingOrientationAnswer = "Inswing") AndAlso
                Me.IsVisible(winProps.Q20_UnitType_SwingOrientation)

            ans = ans AndAlso
                (winProps.QV57_Frame_CustomJambOverallWidthFloatValue < 4.5625) AndAlso Me.IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)

            ans = ans AndAlso
                (winProps.QV56_Frame_SillTypeAnswer = "Low Profile Sill") AndAlso
                Me.IsVisible(winProps.Q56_Frame_SillType)

            ans = ans AndAlso
                (winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground") AndAlso
                Me.IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)

            If ans Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition( _
                                                        "IsFrench", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ans = winProps.CF_IsFrench
            End If

        End If

        ' Same level, anchor question and source questions as 64353; only the message differs.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_64354(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.Q56_Frame_SillType)

            l.SetSourceWindowQuestions(winProps.Q56_Frame_SillType, winProps.Q20_UnitType_SwingOrientation, winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric, winProps.Q25_Frame_SillExtendedtositbrickmould)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Guard for ApplyRuleBasedLimitations_R61286: any one of three hardware type answers on a
        ' visible hardware question. Each comparison is against the whole string, so Multipoint
        ' Lock Installed does not also match its longer (Active Only) variant.
        ans = winProps.QV5_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" AndAlso
            Me.IsVisible(winProps.Q5_Hardware_HardwareType)

        If Not ans Then
            ans = winProps.QV5_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" AndAlso
                Me.IsVisible(winProps.Q5_Hardware_HardwareType)
        End If

        If Not ans Then
            ans = winProps.QV5_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" AndAlso
                Me.IsVisible(winProps.Q5_Hardware_HardwareType)
        End If

        If ans Then

            ' Delegates with the same six arguments and creates no limitation here. Anything that
            ' method adds goes into the same SourceCommon.
            Me.ApplyRuleBasedLimitations_R61286( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Rule for message 65543. Q32 must be visible, answered and not Steel Sidelite. Q13 must
        ' be visible, answered and not No Glass. The custom sidelite glass size must be strictly
        ' between 0 and 6, and IsEnglish must hold.
        ans = (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            (winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "Unanswered") AndAlso
            Me.IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)

        ans = ans AndAlso
            (winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso
            Me.IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)

        ' The size bounds carry no IsVisible check, so the stored float value counts even when its
        ' question is hidden. Example: 5.5 passes, while 0 fails the lower bound and 6 fails the
        ' upper one.
        ans = ans AndAlso
            (winProps.QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue < 6)

        ans = ans AndAlso
            (winProps.QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue > 0)

        If ans Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition( _
                                                    "IsEnglish", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ans = winProps.CF_IsEnglish
        End If

        ' Raised at SalesOrder level but attached to D59_SlabHeightFree, which is not among the
        ' three source questions listed below.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_65543(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.D59_SlabHeightFree)

            ' The source list names the three questions the rule read, while the anchor stays on
            ' the slab height item.
            l.SetSourceWindowQuestions(winProps.Q32_UnitType_DirectSetSideliteOptions, winProps.Q13_SidelitePanel_SideliteGlassFamily, winProps.Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 65593 repeats the 65543 clauses with IsFrench in place of IsEnglish.
        ans = (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            (winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "Unanswered") AndAlso
            Me.IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)

        ans = ans AndAlso
            (winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso
            Me.IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)

        ' As in 65543, the size must be strictly between 0 and 6 regardless of whether its
        ' question is visible.
        ans = ans AndAlso
            (winProps.QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue < 6)

        ans = ans AndAlso
            (winProps.QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue > 0)

        If ans Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition( _
                                                    "IsFrench", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ans = winProps.CF_IsFrench
        End If

        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_65593(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.D59_SlabHeightFree)

            l.SetSourceWindowQuestions(winProps.Q32_UnitType_DirectSetSideliteOptions, winProps.Q13_SidelitePanel_SideliteGlassFamily, winProps.Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 65710 takes the other branch of Q13: exactly No Glass. The Q32 and size
        ' clauses are the same as in 65543.
        ans = (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" AndAlso
            Me.IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)

        ' A size of 0 still fails here, so a No Glass sidelite with no custom size entered never
        ' raises this message.
        ans = ans AndAlso
            (winProps.QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue < 6)

        ans = ans AndAlso
            (winProps.QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue > 0)

        If ans Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition( _
                                                    "IsEnglish", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ans = winProps.CF_IsEnglish
        End If

        ' Raised at SupportIssue level rather than SalesOrder, and still attached to
        ' D59_SlabHeightFree.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_65710(), _
                    LimitationLevels.SupportIssue, _
                    LimitationTypes.System, _
                    winProps.D59_SlabHeightFree)

            l.SetSourceWindowQuestions(winProps.Q32_UnitType_DirectSetSideliteOptions, winProps.Q13_SidelitePanel_SideliteGlassFamily, winProps.Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule for message 65711 repeats 65710 with IsFrench.
        ans = (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" AndAlso
            Me.IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)

        ans = ans AndAlso
            (winProps.QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue < 6)

        ans = ans AndAlso
            (winProps.QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue > 0)

        If ans Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition( _
                                                    "IsFrench", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ans = winProps.CF_IsFrench
        End If

        ' Same SupportIssue level, anchor and source questions as 65710.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_65711(), _
                    LimitationLevels.SupportIssue, _
                    LimitationTypes.System, _
                    winProps.D59_SlabHeightFree)

            l.SetSourceWindowQuestions(winProps.Q32_UnitType_DirectSetSideliteOptions, winProps.Q13_SidelitePanel_SideliteGlassFamily, winProps.Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Rule pair 66143 and 73149: Double-Jamb Continuous mulling plus one of three Q26 answers,
        ' confirmed by IsEnglish.
        ans = winProps.QV61_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous" AndAlso
            Me.IsVisible(winProps.Q61_UnitType_MullingConstructionMethod)

        ' In a VB string literal a doubled quote stands for one quote character. The expected
        ' answer therefore ends with a single quote mark right after 1 1/4.
        ans = ans AndAlso
            winProps.QV26_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso
            Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

        If ans Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition( _
                                                    "IsEnglish", _
                                                    New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                    wgProps.windowGroup, _
                                                                                    wrapProps.oWrap, _
                                                                                    wsProps.windowSet, _
                                                                                    winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ans = winProps.CF_IsEnglish
        End If

        ' Second alternative accepts the w/Nail Fin variant. Only one Q26 value can match, so at
        ' most one of the three alternatives reaches IsEnglish.
        If Not ans Then

            ans = winProps.QV61_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous" AndAlso
                Me.IsVisible(winProps.Q61_UnitType_MullingConstructionMethod)

            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition( _
                                                        "IsEnglish", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ans = winProps.CF_IsEnglish
            End If

        End If

        ' Third alternative accepts the w/ J-Trim variant, with the same literal quote at the end.
        If Not ans Then

            ans = winProps.QV61_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous" AndAlso
                Me.IsVisible(winProps.Q61_UnitType_MullingConstructionMethod)

            ans = ans AndAlso
                winProps.QV26_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso
                Me.IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)

            If ans Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition( _
                                                        "IsEnglish", _
                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                        wgProps.windowGroup, _
                                                                                        wrapProps.oWrap, _
                                                                                        wsProps.windowSet, _
                                                                                        winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ans = winProps.CF_IsEnglish
            End If

        End If

        ' One passing guard produces two separate limitations, both SupportIssue and both attached
        ' to Q26 with the same source questions. Each has its own Contains check, so one can be
        ' added while the other is already present.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_66143(), _
                    LimitationLevels.SupportIssue, _
                    LimitationTypes.System, _
                    winProps.Q26_Frame_BrickmouldorNailFin)

            l.SetSourceWindowQuestions(winProps.Q26_Frame_BrickmouldorNailFin, winProps.Q61_UnitType_MullingConstructionMethod)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If

            ' l is overwritten here; the previous object has already been added or judged a
            ' duplicate.
            l = CreateLimitation( _
                                GetRuleMessage_73149(), _
                    LimitationLevels.SupportIssue, _
                    LimitationTypes.System, _
                    winProps.Q26_Frame_BrickmouldorNailFin)

            l.SetSourceWindowQuestions(winProps.Q26_Frame_BrickmouldorNailFin, winProps.Q61_UnitType_MullingConstructionMethod)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


        ' Guard for ApplyRuleBasedLimitations_R69133: Urbano chosen for either the door slab style
        ' or the steel sidelite style. The second test runs only when the first failed.
        ans = winProps.QV40_DoorPanel_SteelSlabStyleAnswer = "Urbano" AndAlso
            Me.IsVisible(winProps.Q40_DoorPanel_SteelSlabStyle)

        If Not ans Then
            ans = winProps.QV62_SidelitePanel_SteelSideliteStyleAnswer = "Urbano" AndAlso
                Me.IsVisible(winProps.Q62_SidelitePanel_SteelSideliteStyle)
        End If

        If ans Then

            Me.ApplyRuleBasedLimitations_R69133( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Guard for ApplyRuleBasedLimitations_R69445 uses substring matching. IsNullOrEmpty is
        ' tested first so IndexOf is never called on Nothing. InvariantCultureIgnoreCase makes
        ' Semi-Active and SEMI-ACTIVE match too, and IndexOf returns -1 when the text is absent.
        ' Every alternative also needs Q64 Wood Inside.
        ans = Not String.IsNullOrEmpty(winProps.QV63_UnitType_ConfigurationOperationVentingAnswer) AndAlso
            (winProps.QV63_UnitType_ConfigurationOperationVentingAnswer.IndexOf("semi-active", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso
            Me.IsVisible(winProps.Q63_UnitType_ConfigurationOperationVenting)

        ans = ans AndAlso
            winProps.QV64_Frame_InteriorPostMaterialAnswer = "Wood Inside" AndAlso
            Me.IsVisible(winProps.Q64_Frame_InteriorPostMaterial)

        ' Second alternative looks for the same semi-active text in Q65 instead of Q63.
        If Not ans Then

            ans = Not String.IsNullOrEmpty(winProps.QV65_UnitType_OperationVentingAnswer) AndAlso
                (winProps.QV65_UnitType_OperationVentingAnswer.IndexOf("semi-active", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso
                Me.IsVisible(winProps.Q65_UnitType_OperationVenting)

            ans = ans AndAlso
                winProps.QV64_Frame_InteriorPostMaterialAnswer = "Wood Inside" AndAlso
                Me.IsVisible(winProps.Q64_Frame_InteriorPostMaterial)

        End If

        ' Third alternative looks for passive in Q65. An answer such as Semi-Active does not
        ' contain that word, so it covers answers the second alternative misses.
        If Not ans Then

            ans = Not String.IsNullOrEmpty(winProps.QV65_UnitType_OperationVentingAnswer) AndAlso
                (winProps.QV65_UnitType_OperationVentingAnswer.IndexOf("passive", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso
                Me.IsVisible(winProps.Q65_UnitType_OperationVenting)

            ans = ans AndAlso
                winProps.QV64_Frame_InteriorPostMaterialAnswer = "Wood Inside" AndAlso
                Me.IsVisible(winProps.Q64_Frame_InteriorPostMaterial)

        End If

        ' Delegates only once one of the three alternatives held; the R69445 method receives the
        ' arguments unchanged.
        If ans Then

            Me.ApplyRuleBasedLimitations_R69445( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Guard for ApplyRuleBasedLimitations_R69724: a Custom door glass size on a visible
        ' question.
        ans = winProps.QV66_DoorPanel_GlassSizeAnswer = "Custom" AndAlso
            Me.IsVisible(winProps.Q66_DoorPanel_GlassSize)

        If ans Then

            Me.ApplyRuleBasedLimitations_R69724( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Guard for ApplyRuleBasedLimitations_R69730: Steel Sidelite together with a Custom
        ' sidelite glass size, both on visible questions.
        ans = winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso
            Me.IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions)

        ans = ans AndAlso
            winProps.QV70_SidelitePanel_SideliteGlassSizeAnswer = "Custom" AndAlso
            Me.IsVisible(winProps.Q70_SidelitePanel_SideliteGlassSize)

        If ans Then

            Me.ApplyRuleBasedLimitations_R69730( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Guard for ApplyRuleBasedLimitations_R72187: White weatherstrip together with one of
        ' three paint answers, Exterior or either Yes variant. The clause order differs between
        ' alternatives, but both clauses must hold in each, so the result is the same.
        ans = winProps.QV16_ColorFinish_PaintAnswer = "Exterior" AndAlso
            Me.IsVisible(winProps.Q16_ColorFinish_Paint)

        ans = ans AndAlso
            winProps.QV71_Frame_WeatherstripColorAnswer = "White" AndAlso
            Me.IsVisible(winProps.Q71_Frame_WeatherstripColor)

        If Not ans Then

            ans = winProps.QV71_Frame_WeatherstripColorAnswer = "White" AndAlso
                Me.IsVisible(winProps.Q71_Frame_WeatherstripColor)

            ans = ans AndAlso
                winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso
                Me.IsVisible(winProps.Q16_ColorFinish_Paint)

        End If

        If Not ans Then

            ans = winProps.QV71_Frame_WeatherstripColorAnswer = "White" AndAlso
                Me.IsVisible(winProps.Q71_Frame_WeatherstripColor)

            ans = ans AndAlso
                winProps.QV16_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso
                Me.IsVisible(winProps.Q16_ColorFinish_Paint)

        End If

        If ans Then

            Me.ApplyRuleBasedLimitations_R72187( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Guard for ApplyRuleBasedLimitations_R72784: WeatherStrip configuration and a
        ' DV72_SideliteCallWidthValue strictly below 0, each on a visible item.
        ans = (winProps.iPConf = ProductConfigurations.WeatherStrip) AndAlso
            (winProps.DV72_SideliteCallWidthValue < 0) AndAlso
            Me.IsVisible(winProps.D72_SideliteCallWidthFree)

        ' Example: a panel width of 11.5 passes and 11.875 fails the strict limit.
        ans = ans AndAlso
            (winProps.DV35_PanelWidthValue < 11.875) AndAlso
            Me.IsVisible(winProps.D35_PanelWidthFree)

        ' Semi Oper SL may appear anywhere in the Q63 answer and in any letter case. The null
        ' check prevents IndexOf from being called on Nothing.
        ans = ans AndAlso
            Not String.IsNullOrEmpty(winProps.QV63_UnitType_ConfigurationOperationVentingAnswer) AndAlso
            (winProps.QV63_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Semi Oper SL", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso
            Me.IsVisible(winProps.Q63_UnitType_ConfigurationOperationVenting)

        If ans Then

            Me.ApplyRuleBasedLimitations_R72784( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Guard for ApplyRuleBasedLimitations_R74031: a chain of ten predicate methods on
        ' winProps. AndAlso stops at the first one that returns False, so the predicates after it
        ' are not called.
        ans = winProps.AUS74_DoorGlassFamilyAnswer_NEQ_NoGlass()
        ans = ans AndAlso winProps.AUS75_DoorGlassFamilyAnswer_NEQ_Unanswered()
        ans = ans AndAlso winProps.AUS76_DoorGlassFamilyAnswer_NEQ_StandardQuickShip()
        ans = ans AndAlso winProps.AUS77_DoorGlassFamilyAnswer_NEQ_StandardCompleteLine()
        ans = ans AndAlso winProps.AUS78_DoorGlassFamilyAnswer_NEQ_BoreNoGlass()
        ans = ans AndAlso winProps.AUS79_DoorGlassFamilyAnswer_NEQ_CutOutNoGlassWithGlassMoulding()
        ans = ans AndAlso winProps.AUS80_SideliteGlassFamilyAnswer_NEQ_Unanswered()
        ans = ans AndAlso winProps.AUS81_SideliteGlassFamilyAnswer_NEQ_StandardCompleteLine()
        ans = ans AndAlso winProps.AUS82_SideliteGlassFamilyAnswer_NEQ_CutOutNoGlassWithGlassMoulding()
        ans = ans AndAlso winProps.AUS83_SideliteGlassFamilyAnswer_NEQ_BoreNoGlass()

        If ans Then

            Me.ApplyRuleBasedLimitations_R74031( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Guard for ApplyRuleBasedLimitations_R74069: frame width strictly above 148 on a visible
        ' item, or otherwise the tip-to-tip sill horn value strictly above 148. A value of exactly
        ' 148 passes neither test.
        ans = (winProps.DV84_FrameWidthValue > 148) AndAlso
            Me.IsVisible(winProps.D84_FrameWidthFree)

        If Not ans Then

            ans = (winProps.QV85_Frame_SillwHornLengthtiptotipFloatValue > 148) AndAlso
                Me.IsVisible(winProps.Q85_Frame_SillwHornLengthtiptotipFreeNumeric)

        End If

        If ans Then

            Me.ApplyRuleBasedLimitations_R74069( _
                        SourceCommon _
                        , gaProps _
                        , wrapProps _
                        , winProps _
                        , wsProps _
                        , wgProps)

        End If

        ' Rule for message 80271 uses no IsVisible checks. It needs a Custom sill horn length with
        ' a tip-to-tip value strictly above 149.125, confirmed by the IsJambDepthLessThanSillDepth
        ' condition. Example: 150 passes the threshold, while 149.125 fails it.
        ans = winProps.QV86_Frame_SillHornLengthAnswer = "Custom"

        ans = ans AndAlso
            (winProps.QV85_Frame_SillwHornLengthtiptotipFloatValue > 149.125)

        If ans Then
            ' Cached under its own flag, like the IsFrench and IsEnglish conditions. This method
            ' reads it only in this rule.
            If winProps.CFNotSet_IsJambDepthLessThanSillDepth Then
                winProps.CF_IsJambDepthLessThanSillDepth = CustomCondition( _
                                                                        "IsJambDepthLessThanSillDepth", _
                                                                        New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                                        wgProps.windowGroup, _
                                                                                                        wrapProps.oWrap, _
                                                                                                        wsProps.windowSet, _
                                                                                                        winProps.oWindow))
                winProps.CFNotSet_IsJambDepthLessThanSillDepth = False
            End If
            ans = winProps.CF_IsJambDepthLessThanSillDepth
        End If

        ' Retry for Flush with Jamb compares the frame width value instead of the tip-to-tip
        ' value. Custom and Flush with Jamb exclude each other, so at most one alternative reaches
        ' the condition.
        If Not ans Then

            ans = winProps.DV84_FrameWidthValue > 149.125

            ans = ans AndAlso
                winProps.QV86_Frame_SillHornLengthAnswer = "Flush with Jamb"

            If ans Then
                If winProps.CFNotSet_IsJambDepthLessThanSillDepth Then
                    winProps.CF_IsJambDepthLessThanSillDepth = CustomCondition( _
                                                                            "IsJambDepthLessThanSillDepth", _
                                                                            New NonCS_CalcLimitations.CustomWindowLimitationConditionParam( _
                                                                                                            wgProps.windowGroup, _
                                                                                                            wrapProps.oWrap, _
                                                                                                            wsProps.windowSet, _
                                                                                                            winProps.oWindow))
                    winProps.CFNotSet_IsJambDepthLessThanSillDepth = False
                End If
                ans = winProps.CF_IsJambDepthLessThanSillDepth
            End If

        End If

        ' Raised at SalesOrder level and attached to the sill horn length question. The tip-to-tip
        ' value is listed as a source even when the Flush with Jamb alternative, which reads the
        ' frame width, caused the message.
        If ans Then
            l = CreateLimitation( _
                                GetRuleMessage_80271(), _
                    LimitationLevels.SalesOrder, _
                    LimitationTypes.System, _
                    winProps.Q86_Frame_SillHornLength)

            l.SetSourceWindowQuestions(winProps.Q86_Frame_SillHornLength, winProps.Q85_Frame_SillwHornLengthtiptotipFreeNumeric)

            If Not SourceCommon.LimitationErrors.Contains(l) Then
                SourceCommon.LimitationErrors.Add(l)
            End If
        End If


    End Sub

#End Region

End Class
