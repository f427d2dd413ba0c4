' These private nested classes each wrap one AWindow and, when constructed, copy selected values
' from it into public fields: its product type, its series ID, or the current backend answer name
' of particular questions found by group name and question name. A question is first looked up in
' the window's own QuestionGroups; only if that leaves it Nothing does the code ask
' ParentWindow.FindQuestion, and the answer string is read only once a question has been found.
' Each constructor stores oWindow before calling its init methods, and every init method returns
' early when oWindow is Nothing, so a Nothing window leaves all fields at their declared defaults.
' Several classes also declare Boolean pairs, a CFNotSet flag starting True beside a CF flag,
' which no code in this file reads or changes. The answer strings hold the values read at
' construction time, so later answer changes do not show in them.
Option Explicit On

Imports WeltaRia.Implementation

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''JIRA 13282
    Partial Private Class WindowInfo_WNAE21
        ''' <summary>
        ''' Defaults to WindowTypes.Unset, and no method in this file assigns it, so that default is
        ''' what this file guarantees.
        ''' </summary>
        Public iShape As WindowTypes = WindowTypes.Unset


''' <summary>
''' Resolves the Brickmould or Nail Fin question of the Frame group. It tries the window's own Frame
''' group first, then the parent window, then copies the answer. For example, a window with no Frame
''' group leaves Group1_Frame Nothing, so the question stays Nothing and the parent lookup below
''' decides the result.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Without a window nothing can be looked up, so the group, question and answer all
            ' keep Nothing; the constructor still goes on to the next init method, which repeats
            ' this guard.
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                ' The question is only taken from the group when the group exists; otherwise it
                ' stays Nothing and the parent fallback below gets its chance.
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            ' The fallback applies only to a window that has a ParentWindow; a window without a
            ' parent that lacks the question keeps Nothing and gets no answer.
            If Not oWindow.ParentWindow Is Nothing Then
                ' FindQuestion takes a group argument alongside the question; passing this local
                ' instead of Group1_Frame keeps Group1_Frame describing only this window's own
                ' groups.
                Dim ignore As QuestionGroup = Nothing
                ' Checking for Nothing first means a question found on the window itself always
                ' wins over the parent's one.
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", ignore, Q2_Frame_BrickmouldorNailFin)
                End If
            End If
            ' The answer comes from whichever question was found, the window's own or the
            ' parent's. When both lookups fail, the answer string stays Nothing, so callers must
            ' treat Nothing as no answer available.
            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

        End Sub

''' <summary>
''' Resolves the Unit Type question of the Unit Type group with the same own-group-then-parent
''' lookup. It touches different fields than InitQuestions1, so neither result depends on which of
''' the two runs first.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' Same early return as in InitQuestions1; a Nothing window leaves the Unit Type fields
            ' at Nothing.
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    ' The group and the question share the name Unit Type, so both arguments are
                    ' the same text.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", ignore, Q4_UnitType_UnitType)
                End If
            End If
            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' oWindow must be assigned before InitOtherFields, InitQuestions1 and InitQuestions2 run,
        ''' because each of them reads the field. Calling New(Nothing) therefore produces an object
        ''' whose question fields are all Nothing and whose iShape is still Unset.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Captures a window's product type together with the answers to Screen Option in the Screen
    ''' group and Unit Type in the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNAE24
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays ProductTypes.Unset when the window is Nothing, because InitOtherFields returns
        ''' before assigning it.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.Unset

        ''' <summary>
        ''' Each question is kept as a triple of group, question and answer string. The group can be
        ''' Nothing even when the question is set, because the question may have come from the
        ''' parent window.
        ''' </summary>
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String


        ''' <summary>
        ''' Copies the scalar window properties; the constructor runs it before the question
        ''' lookups.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' Read once here; a later change to the window's product type does not reach iPType.
            iPType = oWindow.ProductType
        End Sub

''' <summary>
''' Resolves Screen Option in the Screen group, trying the window's own group first and the parent
''' window second.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not Group1_Screen Is Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If

            ' The parent fallback runs only when a ParentWindow exists and the question is still
            ' Nothing after the local lookup.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", ignore, Q2_Screen_ScreenOption)
                End If
            End If
            ' If neither the window nor its parent supplied the question, the answer string stays
            ' Nothing.
            If Not Q2_Screen_ScreenOption Is Nothing Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If

        End Sub

''' <summary>
''' Resolves the Unit Type question; it uses its own fields, so it does not depend on the Screen
''' lookup above.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", ignore, Q4_UnitType_UnitType)
                End If
            End If
            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window first, then fills the product type, the Screen fields and the Unit
        ''' Type fields in that order; all three steps read oWindow.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Holds only the window and its series ID; no questions are looked up.
    ''' </summary>
    Private Class WindowInfo_WNAIE524
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays at the Integer default of 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer


        <JitInPKCaching()> _
            Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Copied once at construction; later series changes on the window are not reflected.
            iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Assigns the window before InitOtherFields reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class


    'JIRA 13404
    Private Class WindowInfo_WNAIE485
        ''' <summary>
        ''' Captures the Exterior Frame Material answer from the Frame group, or from the parent
        ''' window when the window itself does not supply it.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String


''' <summary>
''' Takes the group from the window, the question from that group, falls back to the parent's
''' FindQuestion only when the question is still Nothing, and then reads the answer.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If

            ' A window with no ParentWindow and no own question ends with a Nothing answer.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", ignore, Q2_Frame_ExteriorFrameMaterial)
                End If
            End If
            ' The answer is only read from a found question, so the string is either a backend
            ' answer name or Nothing.
            If Not Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' This class has no InitOtherFields, so only the question lookup runs after the window is
        ''' stored.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    '13593
    Private Class WindowInfo_WNAIE486
        ''' <summary>
        ''' Same fields and lookup as the Exterior Frame Material holder above: one group, one
        ''' question, one answer, with the parent window as fallback.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

        ''' <summary>
        ''' Own Frame group first, parent window second, answer last; each step is skipped when the
        ''' earlier one leaves the needed object Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", ignore, Q2_Frame_ExteriorFrameMaterial)
                End If
            End If
            ' When both lookups fail the answer string stays Nothing.
            If Not Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Stores the window before InitQuestions1 reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    '13593
    Private Class WindowInfo_WNAIE487
        ''' <summary>
        ''' Another holder with the same shape for Exterior Frame Material; it shares no state with
        ''' the classes above.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

        ''' <summary>
        ''' Same three-step lookup: own Frame group, then parent window, then answer copy.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", ignore, Q2_Frame_ExteriorFrameMaterial)
                End If
            End If
            If Not Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Stores the window before the lookup runs.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class


    'jira 13856
    Private Class WindowInfo_WNAIE626
        ''' <summary>
        ''' Captures two answers from the same Frame group: Prep Frame for Storm Door and Exterior
        ''' Frame Material.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PrepFrameforStormDoor As Question
        Public QV2_Frame_PrepFrameforStormDoorAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String


        ''' <summary>
        ''' Both questions come from one group lookup, but each falls back to the parent on its own
        ''' and each answer is copied on its own.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                ' Both questions are read from the same group in one pass; if the group is
                ' Nothing, both stay Nothing and both go to the parent fallback.
                Q2_Frame_PrepFrameforStormDoor = Group1_Frame.Questions("Prep Frame for Storm Door")
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                ' Each question gets its own fallback check. For example, if only Exterior Frame
                ' Material is set after the local lookup, just Prep Frame for Storm Door is
                ' requested from the parent, so the two questions can come from different windows.
                If Q2_Frame_PrepFrameforStormDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame for Storm Door", ignore, Q2_Frame_PrepFrameforStormDoor)
                End If
                ' The same ignore local is reused for the second call; its contents are never
                ' read.
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", ignore, Q3_Frame_ExteriorFrameMaterial)
                End If
            End If
            ' Each answer depends only on its own question, so one can be set while the other
            ' stays Nothing.
            If Not Q2_Frame_PrepFrameforStormDoor Is Nothing Then
                QV2_Frame_PrepFrameforStormDoorAnswer = Q2_Frame_PrepFrameforStormDoor.CurrentAnswerBackendName
            End If

            If Not Q3_Frame_ExteriorFrameMaterial Is Nothing Then
                QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Stores the window before InitQuestions1 reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    'Jira 13575
    Private Class WindowInfo_WNAIE627
        ''' <summary>
        ''' Same two Frame questions and lookup as the previous class, kept in separate fields of
        ''' this class.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PrepFrameforStormDoor As Question
        Public QV2_Frame_PrepFrameforStormDoorAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String


        ''' <summary>
        ''' Looks up both Frame questions locally, fills any still Nothing from the parent, then
        ''' copies each found answer.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_PrepFrameforStormDoor = Group1_Frame.Questions("Prep Frame for Storm Door")
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                ' The parent is asked only for the questions the local group did not supply.
                If Q2_Frame_PrepFrameforStormDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame for Storm Door", ignore, Q2_Frame_PrepFrameforStormDoor)
                End If
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", ignore, Q3_Frame_ExteriorFrameMaterial)
                End If
            End If
            ' A missing question leaves its answer as Nothing without affecting the other answer.
            If Not Q2_Frame_PrepFrameforStormDoor Is Nothing Then
                QV2_Frame_PrepFrameforStormDoorAnswer = Q2_Frame_PrepFrameforStormDoor.CurrentAnswerBackendName
            End If

            If Not Q3_Frame_ExteriorFrameMaterial Is Nothing Then
                QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Stores the window before the lookup runs.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    'Jira 13593
    Private Class WindowInfo_WNAIE23
        ''' <summary>
        ''' Captures the Sill Type answer from the Frame group, with the parent window as fallback.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        ''' <summary>
        ''' Own Frame group first, then ParentWindow.FindQuestion if Sill Type is still Nothing,
        ''' then the answer copy.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", ignore, Q2_Frame_SillType)
                End If
            End If
            ' The answer stays Nothing when no window in the chain supplied Sill Type.
            If Not Q2_Frame_SillType Is Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Stores the window before InitQuestions1 reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class


    ''' <summary>
    ''' Holds only the window and one flag pair; the constructor runs no init method.
    ''' </summary>
    Private Class WindowInfo_WNAIE676
        Public oWindow As AWindow

        ''' <summary>
        ''' The NotSet flag starts True and its partner starts False; neither is changed in this
        ''' file.
        ''' </summary>
        Public CFNotSet_AcI674Cas As Boolean = True
        Public CF_AcI674Cas As Boolean

        ''' <summary>
        ''' Only stores the window; no value is read from it at construction.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class


    ''' <summary>
    ''' Holds four flag pairs plus the Mulling Construction Method answer from the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNAIE209
        Public oWindow As AWindow

        ''' <summary>
        ''' Each NotSet flag starts True beside a False partner; this file only declares them.
        ''' </summary>
        Public CFNotSet_A11I706C1 As Boolean = True
        Public CF_A11I706C1 As Boolean

        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean


        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

''' <summary>
''' Looks up Mulling Construction Method in the window's Unit Type group, asks the parent if it is
''' still Nothing, then copies the answer.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", ignore, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            ' The answer stays Nothing when neither the window nor its parent supplied the
            ' question.
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window, then resolves the single question.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class


    ''' <summary>
    ''' Two flag pairs plus the Mulling Construction Method answer; the lookup matches the class
    ''' above.
    ''' </summary>
    Private Class WindowInfo_WNAIE211
        Public oWindow As AWindow

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean


        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

''' <summary>
''' Own Unit Type group first, then the parent window, then the answer copy.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", ignore, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub
          ''' <summary>
          ''' Stores the window before the lookup reads it.
          ''' </summary>
          <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' One flag pair plus the Mulling Construction Method answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE210
        Public oWindow As AWindow

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

''' <summary>
''' Same own-group-then-parent lookup for Mulling Construction Method.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", ignore, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window before the lookup reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class


    ''' <summary>
    ''' Four flag pairs plus the Mulling Construction Method answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE726
        Public oWindow As AWindow

        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean


        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

''' <summary>
''' Local Unit Type group first; the parent's FindQuestion runs only when the question is still
''' Nothing.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", ignore, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window before the lookup reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Four flag pairs plus the Mulling Construction Method answer, with the same lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIE727
        Public oWindow As AWindow

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean

        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean


        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

''' <summary>
''' Own group, then parent, then answer; a Nothing window leaves all three at Nothing.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", ignore, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub
          ''' <summary>
          ''' Stores the window before the lookup reads it.
          ''' </summary>
          <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Four flag pairs plus the Mulling Construction Method answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE728
        Public oWindow As AWindow

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean

        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean

        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

''' <summary>
''' Same lookup; the answer is Nothing when no window supplies the question.
''' </summary>
<JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim ignore As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", ignore, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window before the lookup reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Keeps the window's product type as text instead of a ProductTypes value.
    ''' </summary>
    Private Class WindowInfo_WNAIE547
        Public oWindow As AWindow
        Public sPType As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' With a Nothing window sPType stays Nothing, not the text of ProductTypes.Unset, so
            ' callers comparing strings must handle Nothing separately.
            sPType = oWindow.ProductType.ToString()
        End Sub

        ''' <summary>
        ''' Stores the window before InitOtherFields reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Same text form of the product type as the previous class, kept in a separate type.
    ''' </summary>
    Private Class WindowInfo_WNAIE548
        Public oWindow As AWindow
        Public sPType As String


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Converted once at construction; sPType stays Nothing if the window is Nothing.
            sPType = oWindow.ProductType.ToString()
        End Sub

        ''' <summary>
        ''' Stores the window before InitOtherFields reads it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class


    Partial Private Class WindowInfo_WNAIE223
        ''' <summary>
        ''' Holds five flags with no NotSet partners, plus Hardware Type question fields; no code
        ''' here looks up that question.
        ''' </summary>
        Public oWindow As AWindow
        Public CF_AcI621Cac As Boolean


        Public CF_A11I670C1 As Boolean

        Public CF_A11I670C2 As Boolean


        Public CF_A11I670C3 As Boolean


        Public CF_A11I670C4 As Boolean


        ''' <summary>
        ''' These Hardware fields are only declared here, so they stay Nothing unless assigned
        ''' elsewhere.
        ''' </summary>
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String

        ''' <summary>
        ''' Copies the window's product type into iPType, returning early with a Nothing window.
        ''' </summary>
        <JitInPKCaching()> _
     Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType

        End Sub


    End Class

End Class
