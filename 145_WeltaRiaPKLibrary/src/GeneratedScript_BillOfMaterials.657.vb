' Defines small helper classes nested in the bill-of-materials script, each holding one AWindow
' and copying selected facts about it into public fields when constructed. A constructor stores
' the window and then calls its initialisers in a fixed order. InitOtherFields copies product
' type, base product type or series ID straight from the window. Each InitQuestionsN looks up a
' named question group and question on the window, falls back to the parent window's FindQuestion
' when that leaves the question Nothing, and copies the current backend answer name or float
' value. Fields keep their defaults (Nothing for strings, -1 for floats, True/False for flag
' pairs) whenever the window is Nothing or a question is not found, so those defaults mark a
' missing answer.
Option Strict Off
Option Explicit On

Imports WeltaRia.DBLibrary
Imports WeltaRia.Interface
Imports System.Math


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Per Window Classes"

    Partial Private Class WindowInfo_WNAIE525
        ''' <summary>
        ''' Starts at -1 rather than the Single default of zero, so a value that is never filled in
        ''' stays distinguishable from a genuine answer of 0.
        ''' </summary>
        Public QV4_Frame_CustomExteriorJambExtensionDepthFloatValue As Single = -1

        ''' <summary>
        ''' Stores the window before calling InitOtherFields and then InitQuestions1, so both
        ''' initialisers run against this window rather than a Nothing reference.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Frame group's Brickmould or Nail Fin backend answer for one window; the answer is
    ''' read once, at construction, and this class does not refresh it if the question changes
    ''' later.
    ''' </summary>
    Private Class WindowInfo_WNAIE113
        Public oWindow As AWindow

        ''' <summary>
        ''' Group, question and answer fields are kept side by side so callers can reach the
        ''' question object itself as well as the answer copied from it.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        ''' <summary>
        ''' Resolves the question in two steps: the window's own Frame group first, then the parent
        ''' window's FindQuestion only if the first step left the question Nothing. Example: a
        ''' window whose Frame group lookup returns Nothing but whose parent holds the question ends
        ''' with the parent's answer; with no parent and no match the answer field stays Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Brickmould or Nail Fin
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' A missing group leaves the question Nothing, which is what makes the parent fallback
            ' below run.
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            ' Only windows with a parent get the fallback; a window without one and with no match
            ' keeps the question Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Placeholder for FindQuestion's group argument; its value is not read afterwards.
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    ' Passes the question field itself as the last argument; the Nothing check
                    ' that follows reads that field again to see whether the parent lookup
                    ' produced a question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", dummy_Group, Q2_Frame_BrickmouldorNailFin)
                End If
            End If

            ' Guards the read so that an unresolved question leaves the answer Nothing instead of
            ' raising a NullReferenceException.
            If Not (Q2_Frame_BrickmouldorNailFin Is Nothing) Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' oWindow must be assigned before InitQuestions1 runs; otherwise its Nothing check exits
        ''' at once and the answer is never read.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds one window plus three CFNotSet/CF flag pairs; the constructor only stores the window,
    ''' so every pair stays at NotSet True and value False until code outside the class writes them.
    ''' </summary>
    Private Class WindowInfo_WNAIE534
        Public oWindow As AWindow

        ''' <summary>
        ''' Paired with CF_A11I517C2 on the next line; the NotSet flag starts True while the value
        ''' starts at the Boolean default False.
        ''' </summary>
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        ''' <summary>
        ''' Keeps the window reference only; no flags or questions are read from it here, and a
        ''' Nothing window is accepted without error.
        ''' </summary>
        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Same layout as WindowInfo_WNAIE534 but with only the C3 and C4 pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE535
        Public oWindow As AWindow

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Carries a single flag pair, C4, beside the window; both start in the not-set state.
    ''' </summary>
    Private Class WindowInfo_WNAIE536
        Public oWindow As AWindow

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Member for member the same as WindowInfo_WNAIE534: the C2, C3 and C4 pairs, each starting
    ''' with NotSet True.
    ''' </summary>
    Private Class WindowInfo_WNAIE498
        Public oWindow As AWindow

        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as WindowInfo_WNAIE535, with the C3 and C4 pairs only.
    ''' </summary>
    Private Class WindowInfo_WNAIE972
        Public oWindow As AWindow

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Another class with all three pairs C2 to C4; its constructor likewise reads nothing from the
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNAIE494
        Public oWindow As AWindow

        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' C3 and C4 pairs only, initialised to not set.
    ''' </summary>
    Private Class WindowInfo_WNAIE499
        Public oWindow As AWindow

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Single C4 pair beside the window, as in WindowInfo_WNAIE536.
    ''' </summary>
    Private Class WindowInfo_WNAIE973
        Public oWindow As AWindow

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' C3 and C4 pairs, identical in layout to WindowInfo_WNAIE499.
    ''' </summary>
    Private Class WindowInfo_WNAIE495
        Public oWindow As AWindow

        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Single C4 pair, starting not set.
    ''' </summary>
    Private Class WindowInfo_WNAIE500
        Public oWindow As AWindow

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' The only flag class here whose pair is ICAP500 rather than one of the A11I517 pairs; it
    ''' starts with NotSet True and value False.
    ''' </summary>
    Private Class WindowInfo_WNAIE974
        Public oWindow As AWindow

        Public CFNotSet_ICAP500 As Boolean = True
        Public CF_ICAP500 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Single C4 pair beside the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE496
        Public oWindow As AWindow

        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Reads the product type and two numeric U value answers, one from the Door Panel group and
    ''' one from the Sidelite Panel group, all at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE659
        Public oWindow As AWindow

        ''' <summary>
        ''' Filled by InitOtherFields; keeps the default ProductTypes value when the window is
        ''' Nothing.
        ''' </summary>
        Public iPType As ProductTypes
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_UvaluemetricFreeNumeric As Question
        ''' <summary>
        ''' -1 marks a U value that was not found; a resolved question replaces it with its
        ''' CurrentFloatValue, so an answer of 1.2 reads 1.2 while an unresolved door panel question
        ''' reads -1.
        ''' </summary>
        Public QV2_DoorPanel_UvaluemetricFloatValue As Single = -1
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric As Question
        Public QV4_SidelitePanel_SideliteUvaluemetricFloatValue As Single = -1

        ''' <summary>
        ''' Copies the product type once; later changes on the window are not reflected in iPType.
        ''' </summary>
        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Same group-then-parent lookup as the string questions, but copies CurrentFloatValue
        ''' instead of a backend name.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: U value metric
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not (Group1_DoorPanel Is Nothing) Then
                Q2_DoorPanel_UvaluemetricFreeNumeric = Group1_DoorPanel.Questions("U value metric")
            End If

            ' The parent fallback is tried only when the Door Panel lookup left the question
            ' Nothing, so an own-window question always wins over the parent's.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_DoorPanel_UvaluemetricFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "U value metric", dummy_Group, Q2_DoorPanel_UvaluemetricFreeNumeric)
                End If
            End If

            ' Without a resolved question the float keeps its -1 start value.
            If Not (Q2_DoorPanel_UvaluemetricFreeNumeric Is Nothing) Then
                QV2_DoorPanel_UvaluemetricFloatValue = Q2_DoorPanel_UvaluemetricFreeNumeric.CurrentFloatValue
            End If

        End Sub

        ''' <summary>
        ''' Handles the Sidelite Panel group on its own, so failing to find Door Panel has no effect
        ''' on this lookup.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Sidelite U value metric
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not (Group3_SidelitePanel Is Nothing) Then
                Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric = Group3_SidelitePanel.Questions("Sidelite U value metric")
            End If

            ' Parent fallback searches the parent for the Sidelite Panel group and question by the
            ' same names as the direct lookup.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite U value metric", dummy_Group, Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric)
                End If
            End If

            ' An unresolved sidelite question leaves QV4 at -1.
            If Not (Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric Is Nothing) Then
                QV4_SidelitePanel_SideliteUvaluemetricFloatValue = Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric.CurrentFloatValue
            End If

        End Sub

        ''' <summary>
        ''' Runs the three initialisers after storing the window; none reads another's output, so
        ''' their order among themselves is not relied on, but all three need oWindow set first.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the product type, the Frame group's Transom Frame Material answer and the Unit Type
    ''' group's Mastergrain Frame answer.
    ''' </summary>
    Private Class WindowInfo_WNPE7
        Public oWindow As AWindow

        Public iPType As ProductTypes
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_MastergrainFrame As Question
        Public QV4_UnitType_MastergrainFrameAnswer As String

        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            ' Product type is copied directly and needs no parent fallback.
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Frame group lookup with parent fallback, ending in the backend answer name of Transom
        ''' Frame Material.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Transom Frame Material
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", dummy_Group, Q2_Frame_TransomFrameMaterial)
                End If
            End If

            If Not (Q2_Frame_TransomFrameMaterial Is Nothing) Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Looks in Unit Type rather than Frame, so it keeps its own group field Group3_UnitType;
        ''' the parent fallback uses the same group name.
        ''' </summary>
        <JitInPKCaching()> _
         Private Sub InitQuestions2()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Mastergrain Frame
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group3_UnitType Is Nothing) Then
                Q4_UnitType_MastergrainFrame = Group3_UnitType.Questions("Mastergrain Frame")
            End If

            ' Each InitQuestionsN declares its own placeholder group; the two methods share no
            ' local state.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q4_UnitType_MastergrainFrame Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", dummy_Group, Q4_UnitType_MastergrainFrame)
                End If
            End If

            ' Mastergrain Frame answer stays Nothing if neither this window nor its parent
            ' supplies the question.
            If Not (Q4_UnitType_MastergrainFrame Is Nothing) Then
                QV4_UnitType_MastergrainFrameAnswer = Q4_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Stores the window, then product type, then the Frame question, then the Unit Type
        ''' question.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches product type and three Frame group answers (transom, exterior and interior frame
    ''' material), plus a HasOutswingMainWindow flag pair that this class never assigns.
    ''' </summary>
    Private Class WindowInfo_WNPE10
        Public oWindow As AWindow

        Public iPType As ProductTypes
        ''' <summary>
        ''' Starts in the not-set state; nothing in this class reads the window to fill it.
        ''' </summary>
        Public CFNotSet_HasOutswingMainWindow As Boolean = True
        Public CF_HasOutswingMainWindow As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        Public Q4_Frame_InteriorFrameMaterial As Question
        Public QV4_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Transom Frame Material
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' All three questions come from one Frame group lookup; when that group is Nothing all
            ' three stay Nothing and each then tries the parent separately.
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                Q4_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' One placeholder serves all three FindQuestion calls, since its value is never
                ' read.
                Dim dummy_Group As QuestionGroup = Nothing
                ' Each fallback is independent: a question found in the window's own group skips
                ' its parent lookup even if its siblings need one.
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", dummy_Group, Q2_Frame_TransomFrameMaterial)
                End If
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", dummy_Group, Q3_Frame_ExteriorFrameMaterial)
                End If
                If Q4_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummy_Group, Q4_Frame_InteriorFrameMaterial)
                End If
            End If

            ' Each answer is copied only if its own question resolved, so one unresolved question
            ' leaves just its answer Nothing.
            If Not (Q2_Frame_TransomFrameMaterial Is Nothing) Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Not (Q3_Frame_ExteriorFrameMaterial Is Nothing) Then
                QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not (Q4_Frame_InteriorFrameMaterial Is Nothing) Then
                QV4_Frame_InteriorFrameMaterialAnswer = Q4_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Two initialisers only; all three questions are handled inside InitQuestions1.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same as WindowInfo_WNPE7 without the Mastergrain Frame question: product type plus the
    ''' Transom Frame Material backend answer.
    ''' </summary>
    Private Class WindowInfo_WNPE12
        Public oWindow As AWindow

        Public iPType As ProductTypes
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Frame group first, then parent window, then backend answer name copied if a question was
        ''' resolved.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Transom Frame Material
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", dummy_Group, Q2_Frame_TransomFrameMaterial)
                End If
            End If

            If Not (Q2_Frame_TransomFrameMaterial Is Nothing) Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Frame group's Sill Type backend answer; WindowInfo_WNPE15 and WindowInfo_WNPE16
    ''' repeat this class member for member.
    ''' </summary>
    Private Class WindowInfo_WNPE14
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Sill Type
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If

            ' Falls back to the parent only while Q2_Frame_SillType is still Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", dummy_Group, Q2_Frame_SillType)
                End If
            End If

            ' Sill type answer stays Nothing when neither lookup resolved the question.
            If Not (Q2_Frame_SillType Is Nothing) Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Identical in fields and behaviour to WindowInfo_WNPE14.
    ''' </summary>
    Private Class WindowInfo_WNPE15
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Sill Type
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If

            ' Parent fallback for Sill Type, as in WindowInfo_WNPE14.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", dummy_Group, Q2_Frame_SillType)
                End If
            End If

            If Not (Q2_Frame_SillType Is Nothing) Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Third copy of the Sill Type cache, with the same lookup order and defaults.
    ''' </summary>
    Private Class WindowInfo_WNPE16
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Sill Type
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", dummy_Group, Q2_Frame_SillType)
                End If
            End If

            ' Copies the backend name only for a resolved question.
            If Not (Q2_Frame_SillType Is Nothing) Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNAIE113: the Frame group's Brickmould or Nail Fin
    ''' backend answer.
    ''' </summary>
    Private Class WindowInfo_WNPE616
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Brickmould or Nail Fin
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            ' Without a parent window an unresolved question is final and the answer stays
            ' Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", dummy_Group, Q2_Frame_BrickmouldorNailFin)
                End If
            End If

            If Not (Q2_Frame_BrickmouldorNailFin Is Nothing) Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Another Brickmould or Nail Fin cache, identical to WindowInfo_WNPE616.
    ''' </summary>
    Private Class WindowInfo_WNPE615
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Brickmould or Nail Fin
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", dummy_Group, Q2_Frame_BrickmouldorNailFin)
                End If
            End If

            ' Backend name copied only after one of the two lookups produced a question.
            If Not (Q2_Frame_BrickmouldorNailFin Is Nothing) Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Third Brickmould or Nail Fin cache with the same lookup order.
    ''' </summary>
    Private Class WindowInfo_WNPE614
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            'Get Answers from Questions

            'Question: Brickmould or Nail Fin
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim dummy_Group As QuestionGroup = Nothing
                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", dummy_Group, Q2_Frame_BrickmouldorNailFin)
                End If
            End If

            If Not (Q2_Frame_BrickmouldorNailFin Is Nothing) Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' As in the other question classes, the window is stored before InitQuestions1 so its
        ''' Nothing check passes for a real window.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Stores only the window's series ID; no questions are read.
    ''' </summary>
    Private Class WindowInfo_WNPE613
        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            ' With a Nothing window iSeriesID stays 0, the Integer default.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Stores the series ID and the base product type, both copied straight from the window.
    ''' </summary>
    Private Class WindowInfo_WNPE607
        Public oWindow As AWindow

        Public iSeriesID As Integer
        Public iBasePType As ProductTypes

        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            'If the Window is nothing, don Nothing
            If oWindow Is Nothing Then Exit Sub

            iSeriesID = oWindow.SeriesID
            ' Reads BaseProductType rather than ProductType as the other classes do.
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Single initialiser; both values are copied in one pass after the window is stored.
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPE608
        ''' <summary>
        ''' Window reference for the Hardware Type fields below.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Follows the same group, question and backend-answer field pattern as the other question
        ''' classes, with each field starting as Nothing.
        ''' </summary>
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String

    End Class

#End Region

End Class
