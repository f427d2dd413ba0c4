' Hides chosen answer options on a window's configuration questions, such as sash reinforcement,
' jamb sizes, glazing method, paint side and jamb extension width. Each private filter routine
' receives the window's property bundles and works only on the question objects held by the
' WindowInfo_WNF it is given. For every question that is present, it marks named answers
' invisible, changing that object in place. When ParadigmPlusAppConfig.CanViewQAScriptHistory is
' on, each hide is also logged through SharedLibrary.AddQAScriptHistory with a numeric id, the
' section, the question, the answer label, the Hid action and winProps.oWindow. The routines keep
' no state of their own, and one chains into another: the jamb-width routine calls the
' jamb-extension routine only when the luma extension material answer is "Aluminum".
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.CommonLibrary
Imports WeltaRia.CommonLibrary.ParadigmPlusStringConstants
Imports WeltaRia.CommonLibrary.ProductUILibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports WeltaRia.PKLibrary.CommonLibrary
Imports WeltaRia.PKLibrary.EnumeratorsLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Window Filtering Methods"

    'Copay rule # 59600
    'ALL 4 SASH REINFORCEMENT COPAYS PER CLIENT
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R84083(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The condition is the constant True, so this block runs on every call and hides the same
        ' nine sash-reinforcement labels whatever the window's current answers are.
        If True Then
            ' Each hide has its own null test rather than one test around all nine. A window whose
            ' Q352 question is Nothing skips every step here, with no exception and no history
            ' entry.
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                ' SetVisible names the answer by the same label string that is passed to the
                ' history call below, so the two must be edited together if a label changes.
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C3-0")
                ' Only the history entry depends on this setting; the hide above happens even when
                ' CanViewQAScriptHistory is False. Each step in this file passes a different
                ' numeric id as the first argument.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83549, "Hardware", "Reinforced Meeting Sash", "MSA VR-C3-0", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C3-1")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83551, "Hardware", "Reinforced Meeting Sash", "MSA VR-C3-1", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C3-2")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83552, "Hardware", "Reinforced Meeting Sash", "MSA VR-C3-2", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C3-3")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83553, "Hardware", "Reinforced Meeting Sash", "MSA VR-C3-3", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            ' After the four C3 labels (indices 0 to 3), the same pattern hides the five C6 labels
            ' (indices 0 to 4). R84089 hides these five C6 labels as well, under its own history
            ' ids.
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-0")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83554, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-0", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-1")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83555, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-1", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-2")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83556, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-2", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-3")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83557, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-3", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-4")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(83558, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-4", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    'Copay rules # 59600, 59601
    'ALL 4 SASH REINFORCEMENT COPAYS PER CLIENT
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R84089(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' This block also runs unconditionally but covers only the five C6 labels. Calling this
        ' routine alone leaves "MSA VR-C3-0" through "MSA VR-C3-3" as they were.
        If True Then
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-0")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The id here differs from the one R84083 logs for the same label (84084 here,
                    ' 83554 there, both for "MSA VR-C6-0"), so the history shows which routine did
                    ' the hide.
                    SharedLibrary.AddQAScriptHistory(84084, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-0", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-1")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84085, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-1", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-2")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84086, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-2", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-3")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84087, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-3", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            ' This routine reads no record of earlier calls. After this fifth step, every C6 label
            ' from 0 to 4 has been passed to SetVisible(False), whether or not R84083 ran first.
            If winProps.Q352_Hardware_ReinforcedMeetingSash IsNot Nothing Then
                winProps.Q352_Hardware_ReinforcedMeetingSash.Answers.SetVisible(False, "MSA VR-C6-4")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84088, "Hardware", "Reinforced Meeting Sash", "MSA VR-C6-4", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    'Copay Rule #: 59598, 59612, 59618, 84073, 84079
    'RULE 59598 :: All walls noted are 7 3/4" for JambWidth
    'Added to rules 59612, 59618, 84073, 84079
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R59904(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The first block hides 7 1/2" and 7 3/4" on both jamb width (Q76) and base jamb depth
        ' (Q79). Each question is null-checked separately, so a window that has Q79 but no Q76
        ' still gets its base-depth choices hidden.
        If True Then
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59915, "Frame", "Jamb Width", "7 1/2""", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 3/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(80091, "Frame", "Jamb Width", "7 3/4""", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            ' Q79 receives the same two labels as Q76, but each gets its own history id (59916 and
            ' 80133 here, against 59915 and 80091 for Q76).
            If winProps.Q79_Frame_BaseJambDepth IsNot Nothing Then
                winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "7 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59916, "Frame", "Base Jamb Depth", "7 1/2""", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q79_Frame_BaseJambDepth IsNot Nothing Then
                winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "7 3/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(80133, "Frame", "Base Jamb Depth", "7 3/4""", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
        End If

        ' This is the only branch in the file that reads a current answer rather than a question
        ' object. When the luma extension material answer equals "Aluminum", R84270 is called with
        ' the same four arguments to hide the two extended-to-interior widths on Q75. For any
        ' other value that call is skipped, and the blocks before and after still run.
        If winProps.QV351_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            WindowQuestionFiltering_R84270(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' This second unconditional block runs after the optional aluminum step. So whether or not
        ' R84270 ran, three two-sided glazing methods on Q277 and three paint answers on Q252 are
        ' hidden.
        If True Then
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Thermo Exterior & Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(58425, "Glass", "Glazing Method", "Thermo Exterior & Interior", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            ' The history ids for the glazing labels are not in label order: 58426 is logged here,
            ' between 58425 above and 58424 below.
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Thermo Exterior Single Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(58426, "Glass", "Glazing Method", "Thermo Exterior Single Interior", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Single Exterior & Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(58424, "Glass", "Glazing Method", "Single Exterior & Interior", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            ' Only "Yes (Exterior and Interior Different)", "Exterior" and "Interior" are hidden
            ' on Q252. This routine leaves every other Paint answer as it was.
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Different)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65121, "Color / Finish", "Paint", "Yes (Exterior and Interior Different)", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Exterior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65122, "Color / Finish", "Paint", "Exterior", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65123, "Color / Finish", "Paint", "Interior", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' In this file, this routine is called only from R59904, and only in the Aluminum case. By
    ''' itself it has no condition and hides both Q75 labels on every call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R84270(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        If True Then
            ' If Q75 is Nothing, both steps are skipped and nothing is logged. The "Aluminum" test
            ' in the caller does not check that Q75 exists.
            If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 1/2"" Extended to Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59919, "Frame", "Other Jamb Extension Width", "8 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/2"" Extended to Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59920, "Frame", "Other Jamb Extension Width", "9 1/2"" Extended to Interior", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    'Copay rules # 59600, 59601, 59602, 59604, 59604, 59606, 59608, 59610, 59612, 59614 (Removed for QA 142), 59616, 59618, 84081, 84083
    'RULE 59600 : MOVED TO OTHER RULE (QA 71)
    'RULE 59601 : MOVED TO OTHER RULE (QA 71)
    'RULE 59602 : MOVED TO OTHER RULE (QA 71)
    'RULE 59604 : MOVED TO OTHER RULE (QA 71)
    'RULE 59606 : MOVED TO OTHER RULE (QA 71)
    'RULE 59608 : MOVED TO OTHER RULE (QA 71)
    'RULE 59610 : MOVED TO OTHER RULE (QA 71)
    'RULE 59612 : MOVED TO OTHER RULE (QA 71), ADDED Q65 PER QA137
    'RULE 59614 : REMOVED (QA 142)
    'RULE 59616 : MOVED TO OTHER RULE (QA 71)
    'RULE 59618 : MOVED TO OTHER RULE (QA 71), ADDED EXISTING QUESTIONS AND COPAYS PER QA137
    'RULE 84081 : MOVED TO OTHER RULE (QA 71)
    'RULE 84083 : MOVED TO OTHER RULE (QA 71), ADDED EXISTING COPAYS PER QA137
    'RULE 59618 : PER CLIENT REQUEST ADDED Q276 NOT EXTERIOR DUAL GLAS 5/8 OAG

    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R59907(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' This routine mirrors R59904. It hides the 3 1/2" size on jamb width and base jamb depth
        ' and the four one-side-set glazing methods, while R59904 hides the 7 1/2" and 7 3/4"
        ' sizes and the two-sided glazing methods. With no branch here, every call hides all six
        ' labels.
        If True Then
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "3 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59905, "Frame", "Jamb Width", "3 1/2""", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            ' Q79 is checked independently of Q76 just above. A window that has only one of the
            ' two questions still gets its 3 1/2" choice hidden on the one it has.
            If winProps.Q79_Frame_BaseJambDepth IsNot Nothing Then
                winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "3 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59906, "Frame", "Base Jamb Depth", "3 1/2""", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            ' Four Q277 labels follow: "Exterior Set Only" and "Interior Set Only", each with
            ' Single and Thermo. If Q277 is Nothing, all four steps are skipped, and the jamb
            ' steps above are unaffected.
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Exterior Set Only, Single")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59908, "Glass", "Glazing Method", "Exterior Set Only, Single", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Exterior Set Only, Thermo")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59909, "Glass", "Glazing Method", "Exterior Set Only, Thermo", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            ' Each step touches a different label, so the order of the steps changes only the
            ' sequence in which history entries are written, not which answers end up hidden.
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Interior Set Only, Single")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59910, "Glass", "Glazing Method", "Interior Set Only, Single", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Interior Set Only, Thermo")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59911, "Glass", "Glazing Method", "Interior Set Only, Thermo", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region
End Class
