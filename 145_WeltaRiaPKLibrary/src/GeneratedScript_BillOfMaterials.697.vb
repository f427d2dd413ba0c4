' Each nested class wraps one AWindow and, when constructed, caches the configuration questions it
' needs together with the backend name of each question's current answer. A question is looked up
' first in the window's own named QuestionGroup and, only if that fails, through the parent
' window's FindQuestion. The answer strings are read once, at construction. The CFNotSet_/CF_
' Boolean pairs are declared with no logic and act as storage slots for conditions evaluated
' outside these constructors. Option Strict Off permits late binding and implicit narrowing, and
' the System.Math and System.Double imports let Math and Double members be called without
' qualification.
Option Strict Off
Imports System.Math
Imports System.Double
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Caches two Unit Type questions and two Frame questions for one window, plus its product
    ''' type. Construction fills these fields in a fixed order, and all of them are left at their
    ''' defaults when the window is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNAIV428
        ''' <summary>
        ''' The single source for every lookup in this class. The constructor assigns it before any
        ''' Init method runs, because each Init method exits at once while it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays at its default until InitOtherFields copies oWindow.ProductType into it. With a
        ''' Nothing window it keeps that default.
        ''' </summary>
        Public iPType As ProductTypes = Nothing

        'Conditional Flags
        Public CFNotSet_AcI674Cas As Boolean = True
        ''' <summary>
        ''' Each condition is a pair of fields. CFNotSet_ starts True and CF_ starts False. A False
        ''' in CF_ is only meaningful once its CFNotSet_ partner has been cleared, so code reading
        ''' CF_AcI674Cas should test CFNotSet_AcI674Cas first.
        ''' </summary>
        Public CF_AcI674Cas As Boolean
        Public CFNotSet_AcI532Csaw As Boolean = True
        ''' <summary>
        ''' Same NotSet/value convention as the pair above. Nothing in this class sets either field.
        ''' </summary>
        Public CF_AcI532Csaw As Boolean
        Public CFNotSet_AcI532Cwsa As Boolean = True
        ''' <summary>
        ''' Same NotSet/value convention. The two AcI532 pairs are independent slots even though
        ''' their names differ only in letter order.
        ''' </summary>
        Public CF_AcI532Cwsa As Boolean


        'WindowCombos
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Holds the resolved Question, or Nothing if neither the window nor its parent has it. The
        ''' QV field beside it is filled only when this is not Nothing.
        ''' </summary>
        Public Q2_UnitType_SwingOrientation As Question
        ''' <summary>
        ''' Snapshot of CurrentAnswerBackendName taken during construction. A later change to the
        ''' question's answer is not reflected here, so callers needing the live value must read it
        ''' through Q2_UnitType_SwingOrientation.
        ''' </summary>
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Q5_UnitType_MullingConstructionMethod As Question
        Public QV5_UnitType_MullingConstructionMethodAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_FrameThickness As Question
        Public QV4_Frame_FrameThicknessAnswer As String
        Public Q6_Frame_TransomFrameMaterial As Question
        Public QV6_Frame_TransomFrameMaterialAnswer As String

        ''' <summary>
        ''' Copies the window's product type and does nothing more. It is called first by the
        ''' constructor, but no question lookup depends on it.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iPType at its declared default rather than throwing.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves the two Unit Type questions in three stages: the own-window group, then the
        ''' parent-window fallback for each question still missing, then the answer snapshot for
        ''' each question found.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' The IsNot Nothing check below handles the case where the window has no "Unit Type"
            ' group. In that case both questions stay Nothing and go to the parent fallback.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                ' Questions found here on the window itself take priority, because the parent
                ' search below runs only for questions still Nothing.
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
                Q5_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            ' A top-level window has no parent, so any question missing from its own group stays
            ' Nothing and its answer field stays Nothing too.
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' oQG is a scratch variable passed to FindQuestion for both lookups and never read
                ' afterwards.
                Dim oQG As QuestionGroup = Nothing
                ' The guard keeps an own-window match from being overwritten by the parent's
                ' question of the same name.
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oQG, Q2_UnitType_SwingOrientation)
                End If
                If Q5_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oQG, Q5_UnitType_MullingConstructionMethod)
                End If
            End If
            ' Each question is checked separately, so one question being absent does not prevent
            ' the other answer from being captured.
            If Not (Q2_UnitType_SwingOrientation Is Nothing) Then QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            If Not (Q5_UnitType_MullingConstructionMethod Is Nothing) Then QV5_UnitType_MullingConstructionMethodAnswer = Q5_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Applies the same own-group, parent-fallback, snapshot sequence to the "Frame" group. It
        ''' touches only Frame fields, so it does not depend on InitQuestions1 having run.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' If the window has no "Frame" group, Group3_Frame is Nothing and both Frame questions
            ' are resolved only through the parent.
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_FrameThickness = Group3_Frame.Questions("Frame Thickness")
                Q6_Frame_TransomFrameMaterial = Group3_Frame.Questions("Transom Frame Material")
            End If
            ' Only questions still Nothing at this point are searched for in the parent window.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_Frame_FrameThickness Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", oQG, Q4_Frame_FrameThickness)
                End If
                If Q6_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oQG, Q6_Frame_TransomFrameMaterial)
                End If
            End If
            ' For example, if Frame Thickness exists on neither window, Q4 and QV4 both stay
            ' Nothing, while QV6 is still filled if Transom Frame Material was found.
            If Not (Q4_Frame_FrameThickness Is Nothing) Then QV4_Frame_FrameThicknessAnswer = Q4_Frame_FrameThickness.CurrentAnswerBackendName
            If Not (Q6_Frame_TransomFrameMaterial Is Nothing) Then QV6_Frame_TransomFrameMaterialAnswer = Q6_Frame_TransomFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Assigns the window first, then runs the three initialisers. They write disjoint fields,
        ''' so their relative order does not change the result.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' This must precede the Init calls, since each one reads oWindow and exits when it is
            ' Nothing.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Caches only the Unit Type / Swing Orientation question and its answer, plus one condition
    ''' slot.
    ''' </summary>
    Private Class WindowInfo_WNAIV703
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_AcI674Cas As Boolean = True
        ''' <summary>
        ''' CFNotSet_AcI674Cas True means CF_AcI674Cas has not been assigned yet. The default False
        ''' in CF_ must not be read as a result on its own.
        ''' </summary>
        Public CF_AcI674Cas As Boolean


        'WindowCombos
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SwingOrientation As Question
        Public QV2_UnitType_SwingOrientationAnswer As String

        ''' <summary>
        ''' Looks in the window's Unit Type group, falls back to the parent window when the question
        ''' is absent, then snapshots the answer backend name.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    ' Reached only when the window has a parent and its own group did not supply
                    ' the question.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oQG, Q2_UnitType_SwingOrientation)
                End If
            End If
            ' If the question is found nowhere, the answer field stays Nothing instead of becoming
            ' an empty string.
            If Not (Q2_UnitType_SwingOrientation Is Nothing) Then QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Sets the window before InitQuestions1, which exits immediately for a Nothing window and
        ''' leaves all fields unset.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds only the window and two condition slots. The constructor performs no lookups, so
    ''' building it cannot fail on missing questions.
    ''' </summary>
    Private Class WindowInfo_WNAIV721
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_A16I709Cs As Boolean = True
        ''' <summary>
        ''' The A16 and A15 pairs follow the NotSet/value convention. Both NotSet flags start True,
        ''' and nothing here clears them.
        ''' </summary>
        Public CF_A16I709Cs As Boolean
        Public CFNotSet_A15I709Cs As Boolean = True
        Public CF_A15I709Cs As Boolean


        ''' <summary>
        ''' Stores the window reference only. No Nothing check is needed because nothing is
        ''' dereferenced.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Same two condition slots as the previous class, declared with A15 first. Declaration order
    ''' has no effect on behaviour.
    ''' </summary>
    Private Class WindowInfo_WNAIV722
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_A15I709Cs As Boolean = True
        ''' <summary>
        ''' CF_A15I709Cs is meaningful only after CFNotSet_A15I709Cs has been set False.
        ''' </summary>
        Public CF_A15I709Cs As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean


        ''' <summary>
        ''' Only records the window. No question groups are read.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Another flag-only wrapper with the same two A15/A16 slots and a constructor that only stores
    ''' the window.
    ''' </summary>
    Private Class WindowInfo_WNAIV723
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_A15I709Cs As Boolean = True
        ''' <summary>
        ''' Same NotSet/value pairing. The False default of CF_ is not a computed result.
        ''' </summary>
        Public CF_A15I709Cs As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean


        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Flag-only wrapper identical in shape to the previous three. No questions are cached.
    ''' </summary>
    Private Class WindowInfo_WNAIV724
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_A15I709Cs As Boolean = True
        Public CF_A15I709Cs As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean


        ''' <summary>
        ''' Stores the window and nothing else.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Caches two Frame questions, Transom Frame Material and Interior Frame Material, and their
    ''' answer backend names. It has no condition slots.
    ''' </summary>
    Private Class WindowInfo_WNAIV442
        Public oWindow As AWindow

        'WindowCombos
        Public Group1_Frame As QuestionGroup
        ''' <summary>
        ''' Nothing when the question exists neither in the window's Frame group nor through the
        ''' parent window.
        ''' </summary>
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        Public Q3_Frame_InteriorFrameMaterial As Question
        Public QV3_Frame_InteriorFrameMaterialAnswer As String

        ''' <summary>
        ''' A missing Frame group sends both questions to the parent fallback. A group that has only
        ''' one of them sends just the missing one.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                Q3_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    ' The same oQG scratch variable is reused for both parent searches, since its
                    ' value is not needed afterwards.
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oQG, Q2_Frame_TransomFrameMaterial)
                End If
                If Q3_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", oQG, Q3_Frame_InteriorFrameMaterial)
                End If
            End If
            ' Answers are captured independently per question, so a missing transom question still
            ' lets the interior answer be set.
            If Not (Q2_Frame_TransomFrameMaterial Is Nothing) Then QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            If Not (Q3_Frame_InteriorFrameMaterial Is Nothing) Then QV3_Frame_InteriorFrameMaterialAnswer = Q3_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Assigns the window, then resolves the questions. Passing Nothing yields an instance
        ''' whose question and answer fields are all Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Same single Swing Orientation question and AcI674Cas slot as the 703 wrapper, with identical
    ''' resolution logic.
    ''' </summary>
    Private Class WindowInfo_WNAIV702
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_AcI674Cas As Boolean = True
        ''' <summary>
        ''' Unset until CFNotSet_AcI674Cas is cleared. Read the NotSet flag before trusting this
        ''' value.
        ''' </summary>
        Public CF_AcI674Cas As Boolean


        'WindowCombos
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SwingOrientation As Question
        Public QV2_UnitType_SwingOrientationAnswer As String

        ''' <summary>
        ''' Own Unit Type group first, parent window second, then a one-time snapshot of the current
        ''' answer's backend name.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oQG, Q2_UnitType_SwingOrientation)
                End If
            End If
            ' The snapshot is taken once and is not refreshed if the answer later changes on the
            ' question.
            If Not (Q2_UnitType_SwingOrientation Is Nothing) Then QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Caches two Unit Type questions, Mulling Construction Method and Direct Set Sidelite Options,
    ''' alongside nine condition slots.
    ''' </summary>
    Private Class WindowInfo_WNAIV717
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_HasLeftSidelite As Boolean = True
        ''' <summary>
        ''' Every flag below uses the same pairing: its CFNotSet_ field starts True, and its CF_
        ''' value is valid only after that flag is cleared. No code in this class assigns any of
        ''' them.
        ''' </summary>
        Public CF_HasLeftSidelite As Boolean
        Public CFNotSet_HasCustomLeftSidelite As Boolean = True
        Public CF_HasCustomLeftSidelite As Boolean
        Public CFNotSet_IsSideliteCutSlab As Boolean = True
        Public CF_IsSideliteCutSlab As Boolean
        Public CFNotSet_HasRightSidelite As Boolean = True
        Public CF_HasRightSidelite As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_HasCustomRightSidelite As Boolean = True
        Public CF_HasCustomRightSidelite As Boolean
        Public CFNotSet_IsParentModularRightSidelite As Boolean = True
        Public CF_IsParentModularRightSidelite As Boolean
        Public CFNotSet_IsParentModularLeftSidelite As Boolean = True
        Public CF_IsParentModularLeftSidelite As Boolean


        'WindowCombos
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' A question found in the window's own group wins, and the parent is searched only for a
        ''' question still Nothing after that step.
        ''' </summary>
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_DirectSetSideliteOptions As Question
        Public QV3_UnitType_DirectSetSideliteOptionsAnswer As String

        ''' <summary>
        ''' Resolves both questions with the own-group, parent-fallback, snapshot sequence. An
        ''' absent Unit Type group skips straight to the parent search.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                Q3_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    ' For example, if the window's group has Direct Set Sidelite Options but not
                    ' Mulling Construction Method, only this call runs and the sidelite question
                    ' is kept from the window.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oQG, Q2_UnitType_MullingConstructionMethod)
                End If
                If Q3_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQG, Q3_UnitType_DirectSetSideliteOptions)
                End If
            End If
            ' Each answer field is written only when its question was resolved. Otherwise it
            ' remains Nothing.
            If Not (Q2_UnitType_MullingConstructionMethod Is Nothing) Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Not (Q3_UnitType_DirectSetSideliteOptions Is Nothing) Then QV3_UnitType_DirectSetSideliteOptionsAnswer = Q3_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Window first, then lookups, because InitQuestions1 returns immediately while oWindow is
        ''' Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Caches the Direct Set Sidelite Options question and answer, with seven condition slots.
    ''' </summary>
    Private Class WindowInfo_WNAIV718
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_A11I517C2 As Boolean = True
        ''' <summary>
        ''' The A11I517 and A11I48x pairs, like the sidelite pairs, follow the NotSet/value
        ''' convention and start as not set.
        ''' </summary>
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_HasRightSidelite As Boolean = True
        Public CF_HasRightSidelite As Boolean
        Public CFNotSet_HasCustomRightSidelite As Boolean = True
        Public CF_HasCustomRightSidelite As Boolean
        Public CFNotSet_IsSideliteCutSlab As Boolean = True
        Public CF_IsSideliteCutSlab As Boolean


        'WindowCombos
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String

        ''' <summary>
        ''' Same three-stage lookup for a single question in the Unit Type group.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As QuestionGroup = Nothing
                ' The parent is consulted only when the window's own group did not yield the
                ' question.
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQG, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If
            ' Nothing here if the question was found nowhere. Callers must allow for a Nothing
            ' answer.
            If Not (Q2_UnitType_DirectSetSideliteOptions Is Nothing) Then QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Same single cached question as the 718 wrapper, with one more condition slot pair for
    ''' A11I517C4 and one for A11I483Cas.
    ''' </summary>
    Private Class WindowInfo_WNAIV719
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public CFNotSet_HasRightSidelite As Boolean = True
        Public CF_HasRightSidelite As Boolean
        Public CFNotSet_HasCustomRightSidelite As Boolean = True
        Public CF_HasCustomRightSidelite As Boolean
        Public CFNotSet_IsSideliteCutSlab As Boolean = True
        Public CF_IsSideliteCutSlab As Boolean


        'WindowCombos
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Resolved once in the constructor, and either the window's own question or the parent's.
        ''' </summary>
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String

        ''' <summary>
        ''' Exits early for a Nothing window. Otherwise it looks in the own group, then the parent,
        ''' then snapshots the answer.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQG, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If
            If Not (Q2_UnitType_DirectSetSideliteOptions Is Nothing) Then QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window before resolving, so the lookup sees a non-Nothing oWindow when one
        ''' was passed.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Caches the Direct Set Sidelite Options question with four condition slots.
    ''' </summary>
    Private Class WindowInfo_WNAIV720
        Public oWindow As AWindow

        'Conditional Flags
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_HasRightSidelite As Boolean = True
        Public CF_HasRightSidelite As Boolean
        Public CFNotSet_HasCustomRightSidelite As Boolean = True
        Public CF_HasCustomRightSidelite As Boolean
        Public CFNotSet_IsSideliteCutSlab As Boolean = True
        Public CF_IsSideliteCutSlab As Boolean


        'WindowCombos
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String

        ''' <summary>
        ''' The own-group match takes priority, and FindQuestion on the parent runs only for a
        ''' still-missing question.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQG, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If
            ' One-time read of the current answer's backend name, and only when the question
            ' exists.
            If Not (Q2_UnitType_DirectSetSideliteOptions Is Nothing) Then QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Window assignment precedes InitQuestions1 for the same early-exit reason as the other
        ''' wrappers.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIV32
        ''' <summary>
        ''' The window whose Color Finish, Unit Type and Frame questions this partial class holds
        ''' fields for.
        ''' </summary>
        Public oWindow As AWindow

        'WindowCombos
        Public Group1_ColorFinish As QuestionGroup
        ''' <summary>
        ''' Each Group/Q/QV triple is arranged like the other wrappers: a group, a question inside
        ''' it, and a string snapshot of that question's current answer backend name. All of them
        ''' stay Nothing until assigned.
        ''' </summary>
        Public Q2_ColorFinish_Color As Question
        Public QV2_ColorFinish_ColorAnswer As String
        Public Q3_ColorFinish_Paint As Question
        Public QV3_ColorFinish_PaintAnswer As String
        Public Q4_ColorFinish_InteriorSlabColor As Question
        Public QV4_ColorFinish_InteriorSlabColorAnswer As String
        Public Q7_ColorFinish_PaintColor As Question
        Public QV7_ColorFinish_PaintColorAnswer As String
        Public Q8_ColorFinish_InteriorPaintColor As Question
        Public QV8_ColorFinish_InteriorPaintColorAnswer As String
        Public Q9_ColorFinish_InteriorColor As Question
        Public QV9_ColorFinish_InteriorColorAnswer As String
        Public Q13_ColorFinish_InteriorFiberglassSlabPainting As Question
        Public QV13_ColorFinish_InteriorFiberglassSlabPaintingAnswer As String
        Public Q14_ColorFinish_Stain As Question
        Public QV14_ColorFinish_StainAnswer As String
        Public Q15_ColorFinish_Stainingmode As Question
        Public QV15_ColorFinish_StainingmodeAnswer As String
        Public Q16_ColorFinish_InteriorStainColor As Question
        Public QV16_ColorFinish_InteriorStainColorAnswer As String
        Public Q17_ColorFinish_FactoryStainColor As Question
        Public QV17_ColorFinish_FactoryStainColorAnswer As String
        ''' <summary>
        ''' The Unit Type questions share this group field with no connection to the Color Finish
        ''' group above.
        ''' </summary>
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_SlabMaterial As Question
        Public QV6_UnitType_SlabMaterialAnswer As String
        Public Q10_UnitType_DirectSetSideliteOptions As Question
        Public QV10_UnitType_DirectSetSideliteOptionsAnswer As String
        ''' <summary>
        ''' Holds the Frame group for the interior frame material question and answer.
        ''' </summary>
        Public Group11_Frame As QuestionGroup
        Public Q12_Frame_InteriorFrameMaterial As Question
        Public QV12_Frame_InteriorFrameMaterialAnswer As String

        ''' <summary>
        ''' Copies the window's product type into iPType, and does nothing when oWindow is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

    End Class

End Class
