' Decides, per window, whether a part of a bill-of-materials assembly stays in the list. Each case
' function starts from True (keep), reads window properties through a case-specific WindowInfo or
' WindowSetInfo wrapper, and sets the result to False when an exclusion rule matches, logging the
' rule number to the history. Larger cases move rules into helper functions that take the current
' result and the wrapper and return the updated result, so rules run in a fixed order and the last
' assignment wins. Custom conditions are evaluated lazily through CustomCondition and cached on
' the wrapper in paired CFNotSet_/CF_ fields, so each is computed at most once per wrapper
' instance.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ZALDETIA.Services.Logging

Imports WeltaRia.PKLibrary.Bom
Imports WeltaRia.Interface
Imports ZALDETIA.Services.Utilities
Imports ZALDETIA.Services.Interfaces


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Applies the AcI873CMTO rule on top of an incoming result. When the custom condition is
    ''' false, the part is excluded under rule 70355. Otherwise rc passes through unchanged, so an
    ''' earlier exclusion made by the caller is kept.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case390_R70357(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer, rc As Boolean, winProps As WindowInfo_WNPE390) As Boolean

        'If NOT EVALUATION AcI873CMTO
        If (winProps.CFNotSet_AcI873CMTO) Then
            ' Evaluated only on first use. Clearing the NotSet flag on the next line marks the
            ' cached value as valid, so any later rule that shares this winProps skips the
            ' CustomCondition call.
            winProps.CF_AcI873CMTO = Me.CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873CMTO = False
        End If
        If (Not winProps.CF_AcI873CMTO) Then
            rc = False
            ' The log receives the textual result ("False"), the assembly and the part. Every call
            ' in this class passes -1 in the other two slots.
            Me.AddHistoryLogEntryFilterRule(70355, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1. Any other iSeriesID, for example 18, excludes it under
    ''' rule 67886.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case434(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        ' The wrapper is created for this call only and dropped at End With, so nothing it reads
        ' or caches carries over to other cases.
        With New WindowInfo_WNPE434(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67886, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Same shape as the other series-1 cases: the part is kept for iSeriesID 1 and excluded under
    ''' 67892 for every other series.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case436(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE436(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67892, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only when custom condition AcI776CMTO holds. The wrapper is new, so its cache
    ''' serves this call alone and the condition is evaluated here at most once.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case418(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE418(SourceWindow)
            'If NOT EVALUATION AcI776CMTO
            If (.CFNotSet_AcI776CMTO) Then
                .CF_AcI776CMTO = Me.CustomCondition("AcI776CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI776CMTO = False
            End If
            ' A false condition excludes the part under 68171. A true one leaves rc at its initial
            ' True.
            If (Not .CF_AcI776CMTO) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(68171, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1, and logs exclusion 67924 for any other series.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case431(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE431(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67924, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Routes on the base product type. A non-empty sBasePType containing "Sliding" in any letter
    ''' case (for example "SLIDING") goes to the glazing-method rules, and everything else, Nothing
    ''' or empty included, goes to the panel rules. The two tests are exact negations, so exactly
    ''' one helper runs.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case446(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        ' Held in a named variable rather than an anonymous With target, so the same instance,
        ' along with its condition cache, can be passed to the helpers.
        Dim winProps As New WindowInfo_WNPE446(SourceWindow)
        With winProps

            'If sBasePType LIKE Sliding AND NOT (EVALUATION QV2_Glass_GlazingMethodAnswer = Unanswered OR EVALUATION QV2_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") THEN
            If (Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                ' The helper receives the current rc (True here) and returns it, possibly changed.
                rc = CSAssemblyPartFiltering_Case446_R70334(SourceWindow, AssemblyID, PartID, rc, winProps)
            End If
            'If NOT sBasePType LIKE Sliding THEN
            If (Not (Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)) Then
                ' Uses IndexOf with an invariant, case-insensitive comparison, the same test as
                ' above, so the branches cannot disagree on a mixed-case value.
                rc = CSAssemblyPartFiltering_Case446_R70336(SourceWindow, AssemblyID, PartID, rc, winProps)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Holds two rules that run in order, and either one can only turn rc to False. Trace: an
    ''' answer of "Unanswered" passes the first rule and fails the triple test, so the incoming rc
    ''' is returned unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case446_R70334(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer, rc As Boolean, winProps As WindowInfo_WNPE446) As Boolean

        'NOT EVALUATION QV2_Glass_GlazingMethodAnswer = Unanswered
        Dim cf As Boolean = Not (winProps.QV2_Glass_GlazingMethodAnswer = "Unanswered")
        'AND NOT (EVALUATION QV2_Glass_GlazingMethodAnswer = "Triple - Sealed Unit")
        If (cf AndAlso Not winProps.QV2_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") Then
            ' Any answer other than "Unanswered" or "Triple - Sealed Unit" excludes the part under
            ' 68020. In VB, an answer that is Nothing compares equal to an empty string, so it is
            ' excluded too.
            rc = False
            Me.AddHistoryLogEntryFilterRule(68020, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
        End If
        'If EVALUATION QV2_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AND EVALUATION AcI755Cpto
        cf = (winProps.QV2_Glass_GlazingMethodAnswer = "Triple - Sealed Unit")
        ' The custom conditions are consulted only for the triple sealed answer. For any other
        ' answer, neither AcI755 condition is ever evaluated.
        If (cf) Then
            If (winProps.CFNotSet_AcI755Cpto) Then
                winProps.CF_AcI755Cpto = Me.CustomCondition("AcI755Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755Cpto = False
            End If
            cf = winProps.CF_AcI755Cpto 'AND EVALUATION AcI755Cpto
        End If
        'OR (EVALUATION QV2_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AND EVALUATION AcI755Cmts)
        If (Not cf) Then
            ' cf can be False here for two reasons: the answer is not triple, or AcI755Cpto
            ' failed. Re-testing the answer means AcI755Cmts is evaluated only when the answer is
            ' triple and AcI755Cpto is false, which matches short-circuit OR.
            cf = (winProps.QV2_Glass_GlazingMethodAnswer = "Triple - Sealed Unit")
            If (cf) Then
                If (winProps.CFNotSet_AcI755Cmts) Then
                    winProps.CF_AcI755Cmts = Me.CustomCondition("AcI755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI755Cmts = False
                End If
                cf = winProps.CF_AcI755Cmts 'AND EVALUATION AcI755Cmts
            End If
        End If
        ' Trace: answer "Triple - Sealed Unit", AcI755Cpto false and AcI755Cmts true give cf True
        ' and exclusion 70929. With both conditions false, nothing is logged by this rule.
        If (cf) Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(70929, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Runs three rules in order, and each can overwrite rc: a glazing exclusion, an AcI873CMTO
    ''' exclusion, then an AcI873Cgto force that sets rc back to True. The force comes last, so it
    ''' wins. For example, a window whose sidelite family is "Standard Complete Line" and is
    ''' excluded by 70335 is still kept when AcI873Cgto holds.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case446_R70336(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer, rc As Boolean, winProps As WindowInfo_WNPE446) As Boolean

        'If (iPType=Window AND EVALUATION QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AND NOT EVALUATION QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit")
        'OR (NOT iPType=Window AND NOT iPType=Door AND EVALUATION QV7_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AND NOT EVALUATION QV8_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit")
        'OR (NOT iPType=Window AND NOT iPType=Door AND EVALUATION QV7_DoorPanel_DoorGlassFamilyAnswer = "Standard Quick Ship" AND NOT EVALUATION QV8_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit")
        'OR (iPType=Window AND EVALUATION QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Quick Ship" AND NOT EVALUATION QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit")
        If (
            (winProps.iPType = ProductTypes.Window AndAlso winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso Not winProps.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit") _
            OrElse
            (Not winProps.iPType = ProductTypes.Window AndAlso Not winProps.iPType = ProductTypes.Door AndAlso winProps.QV7_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso Not winProps.QV8_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
            OrElse
            (Not winProps.iPType = ProductTypes.Window AndAlso Not winProps.iPType = ProductTypes.Door AndAlso winProps.QV7_DoorPanel_DoorGlassFamilyAnswer = "Standard Quick Ship" AndAlso Not winProps.QV8_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
            OrElse
            (winProps.iPType = ProductTypes.Window AndAlso winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Quick Ship" AndAlso Not winProps.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit") _
            ) Then
            ' The four groups split by product type. Windows are judged on the sidelite answers
            ' (QV4/QV5). Types that are neither window nor door are judged on the door-panel
            ' answers (QV7/QV8). A door matches no group, so this rule never excludes a door.
            rc = False
            Me.AddHistoryLogEntryFilterRule(70335, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
        End If
        'If NOT EVALUATION AcI873CMTO
        If (winProps.CFNotSet_AcI873CMTO) Then
            ' Cached on the shared winProps, so the same condition reached from another helper on
            ' this instance is not evaluated again.
            winProps.CF_AcI873CMTO = Me.CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873CMTO = False
        End If
        ' Runs whatever the first rule decided, so one part can collect two exclusion entries
        ' (70335 and 70337).
        If (Not winProps.CF_AcI873CMTO) Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(70337, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
        End If
        'If EVALUATION AcI873Cgto
        If (winProps.CFNotSet_AcI873Cgto) Then
            ' Evaluated on every call of this helper, even when rc is already True, because its
            ' outcome is logged as a separate Force entry.
            winProps.CF_AcI873Cgto = Me.CustomCondition("AcI873Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873Cgto = False
        End If
        If (winProps.CF_AcI873Cgto) Then
            rc = True
            ' Logged with BomHistoryActions.Force and the text "True", which records an override
            ' of any exclusion above rather than a new exclusion.
            Me.AddHistoryLogEntryFilterRule(90093, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Force, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1, and excludes it under 67819 otherwise.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case440(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE440(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67819, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Allows two series: the part stays for iSeriesID 1 or 18 and is excluded under 67828 for any
    ''' other value, for example 21.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case441(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE441(SourceWindow)
            If (.iSeriesID <> 1 AndAlso .iSeriesID <> 18) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67828, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Judges the window set, not the window. The series comes from SourceWindow.ParentWindowset
    ''' through iWSSeries, and the part is kept only when that is 1.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case442(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowSetInfo_WNPE442(SourceWindow.ParentWindowset)
            If (.iWSSeries <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67836, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1, and logs 67839 otherwise.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case443(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE443(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67839, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1, and logs 67840 otherwise.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case444(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE444(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67840, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1, and logs 67845 otherwise.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case445(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE445(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67845, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Inverse of the series-1 cases: the part is excluded for series 1 or 18 and kept for every
    ''' other series.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case377(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE377(SourceWindow)
            If (.iSeriesID = 1 OrElse .iSeriesID = 18) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67804, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Two exclusion lists: series 1 or 18 under 67805, and series 21 through 24 under 88502. The
    ''' sets do not overlap, so at most one entry is logged. For example, series 22 passes the first
    ''' test and is excluded by the second, while series 5 is kept.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case392(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE392(SourceWindow)
            If (.iSeriesID = 1 OrElse .iSeriesID = 18) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67805, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
            If (.iSeriesID = 21 OrElse .iSeriesID = 22 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(88502, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Excludes the part for series 1 or 18 under 67806, and keeps it for all other series.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case380(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE380(SourceWindow)
            If (.iSeriesID = 1 OrElse .iSeriesID = 18) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67806, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Same two disjoint series lists as the case above, with rule numbers 67807 and 88503.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case393(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE393(SourceWindow)
            If (.iSeriesID = 1 OrElse .iSeriesID = 18) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67807, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
            If (.iSeriesID = 21 OrElse .iSeriesID = 22 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(88503, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Same two disjoint series lists, with rule numbers 67808 and 88504. Any series outside 1, 18
    ''' and 21 to 24 keeps the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case394(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE394(SourceWindow)
            If (.iSeriesID = 1 OrElse .iSeriesID = 18) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67808, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
            If (.iSeriesID = 21 OrElse .iSeriesID = 22 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(88504, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1, and logs 67815 otherwise.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case439(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE439(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67815, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1, and logs 67729 otherwise.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case429(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE429(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67729, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Three independent rules run in sequence, and each can only set rc to False, so one part may
    ''' be logged as excluded up to three times. The screen-answer rule applies only to series 1,
    ''' the P66IAc rule applies to every series, and the last rule targets assemblies 127 and 128 on
    ''' series 18.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case432(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNPE432(SourceWindow)
        With winProps
            'If iSeriesID = 1 AND ((AssemblyID = 127 AND EVALUATION QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" AND EVALUATION QV3_Screen_ScreenSideAnswer = "Right") OR (AssemblyID = 128 AND EVALUATION QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" AND EVALUATION QV3_Screen_ScreenSideAnswer = "Left") OR ...)
            If (.iSeriesID = 1) Then
                ' Only series 1 reaches the screen-answer rule. For other series, that rule
                ' contributes nothing and rc stays True until the later checks.
                rc = CSAssemblyPartFiltering_Case432_R67744(SourceWindow, AssemblyID, PartID, rc, winProps)
            End If

            'If NOT EVALUATION P66IAc
            If (.CFNotSet_P66IAc) Then
                .CF_P66IAc = Me.CustomCondition("P66IAc", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_P66IAc = False
            End If
            ' Checked after the screen rule whatever its result, so a series-1 part already
            ' excluded there is logged again here if P66IAc is false.
            If (Not .CF_P66IAc) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(69897, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
            'If AssemblyID = 127 AND iBasePType = ScreenSil AND iSeriesID = 18
            'OR AssemblyID = 128 AND iBasePType = ScreenSil AND iSeriesID = 18
            If (
                (AssemblyID = 127 AndAlso .iBasePType = ProductTypes.ScreenSil AndAlso .iSeriesID = 18) _
                OrElse (AssemblyID = 128 AndAlso .iBasePType = ProductTypes.ScreenSil AndAlso .iSeriesID = 18)
                ) Then
                ' Assembly 127 or 128 with base type ScreenSil on series 18 is excluded under
                ' 83660. The same assemblies on series 1 are handled by the screen-answer helper
                ' instead.
                rc = False
                Me.AddHistoryLogEntryFilterRule(83660, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function
    ''' <summary>
    ''' Assemblies 127 and 128 are tied to opposite screen sides. With "One Sliding Screen", 127 is
    ''' excluded when the side is "Right" and 128 when it is "Left", so only the assembly for the
    ''' other side stays. "No Screen" or "None" excludes the part whatever the assembly. Any other
    ''' combination returns the incoming rc unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case432_R67744(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer, rc As Boolean, winProps As WindowInfo_WNPE432) As Boolean

        'If (AssemblyID = 127 AND EVALUATION QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" AND EVALUATION QV3_Screen_ScreenSideAnswer = "Right") OR (AssemblyID = 128 AND EVALUATION QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" AND EVALUATION QV3_Screen_ScreenSideAnswer = "Left")
        'OR EVALUATION QV2_Screen_ScreenOptionAnswer = "No Screen"
        'OR EVALUATION QV2_Screen_ScreenOptionAnswer = "None"
        If ((AssemblyID = 127 AndAlso winProps.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" AndAlso winProps.QV3_Screen_ScreenSideAnswer = "Right") _
            OrElse (AssemblyID = 128 AndAlso winProps.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" AndAlso winProps.QV3_Screen_ScreenSideAnswer = "Left") _
            OrElse (winProps.QV2_Screen_ScreenOptionAnswer = "No Screen") _
            OrElse (winProps.QV2_Screen_ScreenOptionAnswer = "None")
        ) Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(67743, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1, and excludes it under 67778 for any other series.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case435(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As Boolean

        'evaluate now the case

        Dim rc As Boolean = True

        With New WindowInfo_WNPE435(SourceWindow)
            If (.iSeriesID <> 1) Then
                rc = False
                Me.AddHistoryLogEntryFilterRule(67778, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Exclude, BomHistoryTargets.Part)
            End If
        End With

        Return rc
    End Function

End Class
