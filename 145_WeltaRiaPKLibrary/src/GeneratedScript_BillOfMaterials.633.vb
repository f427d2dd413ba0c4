' Each nested WindowInfo class wraps one AWindow and, in its constructor, copies values from that
' window into public fields: the product type, the series ID, or a question group, a question and
' that question's current backend answer name for fixed group and question names. A question is
' looked up first in the window's own question groups. Only if it is still Nothing and the window
' has a parent is the parent's FindQuestion asked. Every Init method returns at once when oWindow
' is Nothing, so the fields keep their declared defaults. Answers are read once, at construction,
' so a QV field keeps the answer as it stood then even if the question's answer changes later.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIE27

        ''' <summary>
        ''' Declared as the ProductTypes value 0, so 0 is what callers see unless initialization
        ''' assigns the window's product type over it.
        ''' </summary>
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Field initializers such as iPType = 0 run before this constructor body, so values
        ''' assigned by the initializers it calls replace those defaults. oWindow is stored first
        ''' because the initializers read it.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Product-type data is filled in before the question lookup runs.
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Captures only the window's product type and has no question lookups. Use it where nothing
    ''' but the window and its type is read.
    ''' </summary>
    Private Class WindowInfo_WNAIE14

        Public oWindow As AWindow

        ''' <summary>
        ''' Stays 0 when the constructor is given Nothing, because InitOtherFields then exits before
        ''' assigning.
        ''' </summary>
        Public iPType As ProductTypes = 0

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Guards every read below. A Nothing window leaves iPType at 0 instead of throwing.
            If Me.oWindow Is Nothing Then Exit Sub

            ' Copied once. A later change to the window's ProductType does not update this field.
            Me.iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before InitOtherFields runs, since that method reads
            ' oWindow and quits when it is Nothing.
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Caches the product type and the "Transom Frame Material" answer from the "Frame" group,
    ''' falling back to the parent window for the question.
    ''' </summary>
    Private Class WindowInfo_WNAIE467

        Public oWindow As AWindow

        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Each pair starts with the NotSet flag True and the value flag False. This class declares
        ''' them with these defaults and does not change them itself.
        ''' </summary>
        Public CFNotSet_A13I493Cfx As Boolean = True, CF_A13I493Cfx As Boolean
        Public CFNotSet_A13I494Cfx As Boolean = True, CF_A13I494Cfx As Boolean
        Public CFNotSet_A13I495Cfx As Boolean = True, CF_A13I495Cfx As Boolean
        Public CFNotSet_A13I496Cfx As Boolean = True, CF_A13I496Cfx As Boolean
        Public CFNotSet_AcI439Cfx As Boolean = True, CF_AcI439Cfx As Boolean

        ''' <summary>
        ''' The group, question and answer fields are filled by InitQuestions1 and stay Nothing for
        ''' any step of the lookup that finds nothing.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub

            Me.iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If Me.oWindow Is Nothing Then Exit Sub

            ' The Nothing check that follows lets a window without a "Frame" group go on to the
            ' parent fallback rather than stop here.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions.Item("Transom Frame Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' Local only, so even when the parent supplies the question, the Group1_Frame
                ' field does not receive the parent's group and may be Nothing while Q2 is set.
                Dim Group1_Frame_CandidateResult As QuestionGroup = Nothing
                ' Only consulted when the window's own lookup failed. If the window already has
                ' the question, the parent's answer is never looked at.
                If Q2_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", Group1_Frame_CandidateResult, Q2_Frame_TransomFrameMaterial)
            End If

            ' The answer is read from whichever question was found, own or parent's. If neither
            ' was found, the answer string stays Nothing.
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Product type is captured before the question lookup. Both initializers depend on
            ' oWindow having been stored on the line above.
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Caches three answers: door glass family, sidelite glass family and direct-set sidelite
    ''' options. Each comes from its own group with the same own-then-parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIE577

        Public oWindow As AWindow

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If Me.oWindow Is Nothing Then Exit Sub

            ' If the window lacks "Door Panel", Group1_DoorPanel stays Nothing and the question
            ' can only come from the parent below.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            ' With no parent window, a question missing locally stays Nothing. QV2 then stays
            ' Nothing too, so callers must allow for a Nothing answer.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_DoorPanel_CandidateResult As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Group1_DoorPanel_CandidateResult, Q2_DoorPanel_DoorGlassFamily)
            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                ' CurrentAnswerBackendName is captured as a string snapshot. Q2 itself stays a
                ' live reference to the question.
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions2()

            If Me.oWindow Is Nothing Then Exit Sub

            ' Independent of the door-panel lookup: a missing "Door Panel" group does not stop
            ' this sidelite lookup.
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group3_SidelitePanel_CandidateResult As QuestionGroup = Nothing
                ' Same fallback rule as for the door question. The parent is asked only when the
                ' sidelite question was not found on this window.
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Group3_SidelitePanel_CandidateResult, Q4_SidelitePanel_SideliteGlassFamily)
            End If

            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The numbering 5 and 6 continues from the earlier groups and questions, one number per
        ''' group or question across the class.
        ''' </summary>
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions3()

            If Me.oWindow Is Nothing Then Exit Sub

            ' "Unit Type" is looked up like the other groups. A Nothing result leads only to the
            ' parent fallback, never to an exception in this method.
            Group5_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group5_UnitType IsNot Nothing Then
                Q6_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions.Item("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group5_UnitType_CandidateResult As QuestionGroup = Nothing
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Group5_UnitType_CandidateResult, Q6_UnitType_DirectSetSideliteOptions)
            End If

            If Q6_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' The three initializers are independent of each other; each checks oWindow for
            ' Nothing itself, so their order does not change the results.
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()

        End Sub

    End Class

    ''' <summary>
    ''' Same three lookups in the same order as WindowInfo_WNAIE577, kept as a separate type with
    ''' its own fields.
    ''' </summary>
    Private Class WindowInfo_WNAIE576

        Public oWindow As AWindow

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()

            If Me.oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_DoorPanel_CandidateResult As QuestionGroup = Nothing
                ' The candidate group comes back through a local, so Group1_DoorPanel reflects
                ' only this window's own group.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Group1_DoorPanel_CandidateResult, Q2_DoorPanel_DoorGlassFamily)
            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions2()

            If Me.oWindow Is Nothing Then Exit Sub

            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group3_SidelitePanel_CandidateResult As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Group3_SidelitePanel_CandidateResult, Q4_SidelitePanel_SideliteGlassFamily)
            End If

            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions3()

            If Me.oWindow Is Nothing Then Exit Sub

            Group5_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group5_UnitType IsNot Nothing Then
                Q6_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions.Item("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group5_UnitType_CandidateResult As QuestionGroup = Nothing
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Group5_UnitType_CandidateResult, Q6_UnitType_DirectSetSideliteOptions)
            End If

            If Q6_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                ' With a Nothing window every field in this class stays Nothing, because all three
                ' initializers exit at their guard.
                QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Door, then sidelite, then unit-type lookups. Each fills only its own three fields.
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()

        End Sub

    End Class

    ''' <summary>
    ''' Caches the product type plus two questions from each of the door and sidelite panel groups:
    ''' energetic glass and glass family.
    ''' </summary>
    Private Class WindowInfo_WNAIE250

        Public oWindow As AWindow

        Public iPType As ProductTypes = 0

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_EnergeticGlass As Question
        Public QV2_DoorPanel_EnergeticGlassAnswer As String
        ''' <summary>
        ''' Both door questions come from the same Group1_DoorPanel. A single missing group leaves
        ''' both Nothing and sends both to the parent fallback.
        ''' </summary>
        Public Q5_DoorPanel_DoorGlassFamily As Question
        Public QV5_DoorPanel_DoorGlassFamilyAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteEnergeticGlass As Question
        Public QV4_SidelitePanel_SideliteEnergeticGlassAnswer As String
        Public Q6_SidelitePanel_SideliteGlassFamily As Question
        Public QV6_SidelitePanel_SideliteGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub

            Me.iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                ' The two lookups are separate: one question can be found locally while the other
                ' is missing and is then sought on the parent.
                Q2_DoorPanel_EnergeticGlass = Group1_DoorPanel.Questions.Item("Energetic Glass")
                Q5_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' One candidate variable is passed to both FindQuestion calls in this block. Only
                ' a question still Nothing triggers its own call.
                Dim Group1_DoorPanel_CandidateResult As QuestionGroup = Nothing
                If Q2_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", Group1_DoorPanel_CandidateResult, Q2_DoorPanel_EnergeticGlass)
                If Q5_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Group1_DoorPanel_CandidateResult, Q5_DoorPanel_DoorGlassFamily)
            End If
            ' Each answer is read only from a question that was found. An unfound question leaves
            ' its answer string Nothing without affecting the other.
            If Q2_DoorPanel_EnergeticGlass IsNot Nothing Then QV2_DoorPanel_EnergeticGlassAnswer = Q2_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            If Q5_DoorPanel_DoorGlassFamily IsNot Nothing Then QV5_DoorPanel_DoorGlassFamilyAnswer = Q5_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub

            ' Sidelite questions follow the same two-question pattern as the door panel, under
            ' their own group name.
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteEnergeticGlass = Group3_SidelitePanel.Questions.Item("Sidelite Energetic Glass")
                Q6_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group3_SidelitePanel_CandidateResult As QuestionGroup = Nothing
                ' The parent is searched under "Sidelite Panel", the same group name used for the
                ' window's own lookup.
                If Q4_SidelitePanel_SideliteEnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Energetic Glass", Group3_SidelitePanel_CandidateResult, Q4_SidelitePanel_SideliteEnergeticGlass)
                If Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Group3_SidelitePanel_CandidateResult, Q6_SidelitePanel_SideliteGlassFamily)
            End If
            If Q4_SidelitePanel_SideliteEnergeticGlass IsNot Nothing Then QV4_SidelitePanel_SideliteEnergeticGlassAnswer = Q4_SidelitePanel_SideliteEnergeticGlass.CurrentAnswerBackendName
            If Q6_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV6_SidelitePanel_SideliteGlassFamilyAnswer = Q6_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' iPType is set before the question lookups. All three initializers need oWindow
            ' already assigned.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    ''' <summary>
    ''' Door and sidelite glass family answers only, without the unit-type lookup that
    ''' WindowInfo_WNAIE577 also does.
    ''' </summary>
    Private Class WindowInfo_WNAIE469

        Public oWindow As AWindow

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If
            ' The parent fallback applies only after the window's own group or question lookup
            ' came up empty.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_DoorPanel_CandidateResult As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Group1_DoorPanel_CandidateResult, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub

            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group3_SidelitePanel_CandidateResult As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Group3_SidelitePanel_CandidateResult, Q4_SidelitePanel_SideliteGlassFamily)
            End If
            ' Leaves QV4 as Nothing when neither this window nor its parent yields the question.
            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Two initializers, run after oWindow is stored. Each re-checks oWindow itself.
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class

    ''' <summary>
    ''' Same three group and question pairs as WindowInfo_WNAIE577, filled by the same
    ''' own-then-parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIE575

        Public oWindow As AWindow

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Lookup by name: the group name here must match the window's group name exactly as
            ' the collection compares keys.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_DoorPanel_CandidateResult As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Group1_DoorPanel_CandidateResult, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group3_SidelitePanel_CandidateResult As QuestionGroup = Nothing
                ' Asked only when the window's own lookup failed. The answer read next then comes
                ' from the parent's question.
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Group3_SidelitePanel_CandidateResult, Q4_SidelitePanel_SideliteGlassFamily)
            End If
            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then Exit Sub
            Group5_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group5_UnitType IsNot Nothing Then
                Q6_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions.Item("Direct Set Sidelite Options")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group5_UnitType_CandidateResult As QuestionGroup = Nothing
                ' A Nothing result from the parent as well leaves Q6 and QV6 at Nothing.
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Group5_UnitType_CandidateResult, Q6_UnitType_DirectSetSideliteOptions)
            End If
            If Q6_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' All results are fixed at construction. Building a new instance is the only way here
            ' to pick up answers changed afterwards.
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()

        End Sub
    End Class

    ''' <summary>
    ''' Caches the "Glazing Method" answer from the "Glass" group and declares one flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE1134

        Public oWindow As AWindow

        ''' <summary>
        ''' The NotSet flag starts True and the value starts False. This class sets them only
        ''' through these declarations.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True, CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub

            ' Indexing with parentheses goes through the collection's default property rather than
            ' naming Item. Otherwise the lookup follows the same pattern as the other classes.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_Glass_CandidateResult As QuestionGroup = Nothing
                ' Falls back to the parent only if "Glazing Method" was not found on this window,
                ' whether the group or the question was missing.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Group1_Glass_CandidateResult, Q2_Glass_GlazingMethod)
            End If
            If Q2_Glass_GlazingMethod IsNot Nothing Then
                ' Stores the backend answer name as it is at construction time.
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Same "Glazing Method" lookup as WindowInfo_WNAIE1134, without the flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE775

        Public oWindow As AWindow

        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub

            ' A missing "Glass" group leaves Group1_Glass Nothing, and the question can then come
            ' only from the parent.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_Glass_CandidateResult As QuestionGroup = Nothing
                ' With no parent window this line is never reached, and an unfound question leaves
                ' the answer Nothing.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Group1_Glass_CandidateResult, Q2_Glass_GlazingMethod)
            End If
            If Q2_Glass_GlazingMethod IsNot Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' A third copy of the "Glazing Method" lookup, with fields identical to WindowInfo_WNAIE775.
    ''' </summary>
    Private Class WindowInfo_WNAIE1136

        Public oWindow As AWindow

        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_Glass_CandidateResult As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Group1_Glass_CandidateResult, Q2_Glass_GlazingMethod)
            End If
            ' Guards the answer read so that a question found neither locally nor on the parent
            ' does not throw.
            If Q2_Glass_GlazingMethod IsNot Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the window's series ID and has no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE871

        Public oWindow As AWindow

        ''' <summary>
        ''' An Integer defaulting to 0, which is kept when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub

            ' Copied once at construction. Later changes to the window's SeriesID are not seen
            ' here.
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Caches the "Caulk Mouldings" answer from the "Quality Control Options" group, using the
    ''' own-then-parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIE1049

        Public oWindow As AWindow

        Public Group1_QualityControlOptions As QuestionGroup
        Public Q2_QualityControlOptions_CaulkMouldings As Question
        Public QV2_QualityControlOptions_CaulkMouldingsAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub

            ' The Nothing check after this line lets a window without this group fall through to
            ' the parent search.
            Group1_QualityControlOptions = oWindow.QuestionGroups.Item("Quality Control Options")
            If Group1_QualityControlOptions IsNot Nothing Then
                Q2_QualityControlOptions_CaulkMouldings = Group1_QualityControlOptions.Questions.Item("Caulk Mouldings")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Group1_QualityControlOptions_CandidateResult As QuestionGroup = Nothing
                If Q2_QualityControlOptions_CaulkMouldings Is Nothing Then oWindow.ParentWindow.FindQuestion("Quality Control Options", "Caulk Mouldings", Group1_QualityControlOptions_CandidateResult, Q2_QualityControlOptions_CaulkMouldings)
            End If

            If Q2_QualityControlOptions_CaulkMouldings IsNot Nothing Then
                ' Only a found question yields an answer. QV2 stays Nothing otherwise, which
                ' callers must handle.
                QV2_QualityControlOptions_CaulkMouldingsAnswer = Q2_QualityControlOptions_CaulkMouldings.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Runs the single question initializer after oWindow is stored.
            InitQuestions1()
        End Sub

    End Class

End Class
