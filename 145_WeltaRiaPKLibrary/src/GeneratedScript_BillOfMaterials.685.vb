' Holds small per-window snapshot classes for the bill-of-materials script, each built from an
' AWindow and exposing what it read as public fields. A constructor stores the window first and
' then runs its Init methods, which read product type, base product type, series ID or selected
' question answers. Questions are looked up by group and question name on the window itself, and
' only when that fails is the parent window searched. Each answer is copied once as
' CurrentAnswerBackendName, so later edits to the window are not reflected. A Nothing window
' leaves every field at its default, Nothing or 0.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInfo classes and static window info instances"

    Partial Private Class WindowInfo_WNAIV1111
        ''' <summary>
        ''' Source window for this snapshot; stays public so callers can reach the live window
        ''' alongside the copied values.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' The window must be stored before InitQuestions1 runs, because that method reads oWindow
        ''' rather than taking a parameter.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the Unit Type group's Slab Material question and the backend name of its current
    ''' answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV701
        Public oWindow As AWindow

        '
        ' Questions from group: "Unit Type"
        '
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SlabMaterial As Question
        ''' <summary>
        ''' Stays Nothing when neither this window nor its parent yields the question, so callers
        ''' must allow for a missing answer as well as an empty one.
        ''' </summary>
        Public QV2_UnitType_SlabMaterialAnswer As String

        ''' <summary>
        ''' Resolves the question in three steps: the window's own group, then the parent window as
        ''' a fallback, then a one-time read of the current answer.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Without a window there is nothing to read, so the group, question and answer fields
            ' all stay Nothing.
            If oWindow Is Nothing Then Return

            ' The group is looked up by its display name; the Nothing check below lets a window
            ' that lacks this group still fall through to the parent search.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SlabMaterial = Group1_UnitType.Questions.Item("Slab Material")
            End If

            ' The parent is searched only for a question still unresolved here, so a question on
            ' the window itself always takes precedence over the parent's copy.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Receives the group found by FindQuestion; its value is not used afterwards, so
                ' one variable serves every lookup in this block.
                Dim __group As QuestionGroup = Nothing
                ' The question field itself is handed to FindQuestion, so a match on the parent
                ' lands in Q2_UnitType_SlabMaterial and is picked up by the answer read below.
                If Q2_UnitType_SlabMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", __group, Q2_UnitType_SlabMaterial)
            End If

            If Q2_UnitType_SlabMaterial IsNot Nothing Then
                ' A snapshot taken at construction; if the answer changes on the window later,
                ' this string keeps the old backend name.
                QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, then resolves the question; reversing these would leave
        ''' InitQuestions1 seeing Nothing and returning early.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the window's base product type.
    ''' </summary>
    Private Class WindowInfo_WNAIV729
        Public oWindow As AWindow
        ''' <summary>
        ''' Remains 0 when the window is Nothing, so 0 here can mean either no window or a base
        ''' product type whose value is 0.
        ''' </summary>
        Public iBasePType As ProductTypes = 0

        ''' <summary>
        ''' Copies the base product type once; guarded so a Nothing window leaves the default in
        ''' place.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the window's series ID and base product type together in one step.
    ''' </summary>
    Private Class WindowInfo_WNAIV1114
        Public oWindow As AWindow
        ''' <summary>
        ''' Defaults to 0 when no window is given, the same as the product type field below.
        ''' </summary>
        Public iSeriesID As Integer
        Public iBasePType As ProductTypes = 0

        ''' <summary>
        ''' Both values come straight from the window's properties, with no question lookup and no
        ''' parent fallback.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures two questions from the Door Panel group and two from the Sidelite Panel group, each
    ''' group resolved by its own Init method.
    ''' </summary>
    Private Class WindowInfo_WNAIV716
        Public oWindow As AWindow
        '
        ' Questions from group: "Door Panel"
        '
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Q3_DoorPanel_ExecutivePanel As Question
        Public QV3_DoorPanel_ExecutivePanelAnswer As String
        '
        ' Questions from group: "Sidelite Panel"
        '
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SteelSideliteStyle As Question
        Public QV5_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q6_SidelitePanel_SideliteExecutivePanel As Question
        Public QV6_SidelitePanel_SideliteExecutivePanelAnswer As String

        ''' <summary>
        ''' Resolves the two Door Panel questions; each question that is still missing after the
        ''' local lookup is searched for on the parent on its own.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
                Q3_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions.Item("Executive Panel")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                ' Each fallback is independent: if Steel Slab Style was found locally but
                ' Executive Panel was not, only Executive Panel is searched for on the parent.
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", __group, Q2_DoorPanel_SteelSlabStyle)
                If Q3_DoorPanel_ExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", __group, Q3_DoorPanel_ExecutivePanel)
            End If

            ' Answers are read only after both lookups finish, so a question found on the parent
            ' still contributes its answer.
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV3_DoorPanel_ExecutivePanelAnswer = Q3_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Same resolution pattern as InitQuestions1, applied to the Sidelite Panel group's style
        ''' and executive-panel questions.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' Uses its own group field, so a missing Sidelite Panel group does not affect the Door
            ' Panel results.
            Group4_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group4_SidelitePanel IsNot Nothing Then
                Q5_SidelitePanel_SteelSideliteStyle = Group4_SidelitePanel.Questions.Item("Steel Sidelite Style")
                Q6_SidelitePanel_SideliteExecutivePanel = Group4_SidelitePanel.Questions.Item("Sidelite Executive Panel")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                If Q5_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", __group, Q5_SidelitePanel_SteelSideliteStyle)
                If Q6_SidelitePanel_SideliteExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", __group, Q6_SidelitePanel_SideliteExecutivePanel)
            End If

            If Q5_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV5_SidelitePanel_SteelSideliteStyleAnswer = Q5_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
            If Q6_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV6_SidelitePanel_SideliteExecutivePanelAnswer = Q6_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The two Init methods touch separate fields and read only the window, so their order does
        ''' not change the result; both need oWindow assigned first.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Combines the product type and base product type with three Door Panel and three Sidelite
    ''' Panel questions, adding the Prestige Moulding Style question to each group.
    ''' </summary>
    Private Class WindowInfo_WNAIV668
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public iBasePType As ProductTypes = 0
        '
        ' Questions from group: "Door Panel"
        '
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Q3_DoorPanel_ExecutivePanel As Question
        Public QV3_DoorPanel_ExecutivePanelAnswer As String
        Public Q7_DoorPanel_PrestigeMouldingStyle As Question
        Public QV7_DoorPanel_PrestigeMouldingStyleAnswer As String
        '
        ' Questions from group: "Sidelite Panel"
        '
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SteelSideliteStyle As Question
        Public QV5_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q6_SidelitePanel_SideliteExecutivePanel As Question
        Public QV6_SidelitePanel_SideliteExecutivePanelAnswer As String
        Public Q8_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String

        ''' <summary>
        ''' Reads both the product type and the base product type, so callers can compare the
        ''' window's own type with its base type.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Resolves the three Door Panel questions, falling back to the parent one question at a
        ''' time.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
                Q3_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions.Item("Executive Panel")
                Q7_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions.Item("Prestige Moulding Style")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", __group, Q2_DoorPanel_SteelSlabStyle)
                If Q3_DoorPanel_ExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", __group, Q3_DoorPanel_ExecutivePanel)
                ' With three questions, any mix can come from the window or from the parent; for
                ' example, two found locally and Prestige Moulding Style found on the parent.
                If Q7_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", __group, Q7_DoorPanel_PrestigeMouldingStyle)
            End If

            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV3_DoorPanel_ExecutivePanelAnswer = Q3_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
            If Q7_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                QV7_DoorPanel_PrestigeMouldingStyleAnswer = Q7_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the three Sidelite Panel questions in the same way, with their answers read
        ''' only after the parent fallback.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group4_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group4_SidelitePanel IsNot Nothing Then
                Q5_SidelitePanel_SteelSideliteStyle = Group4_SidelitePanel.Questions.Item("Steel Sidelite Style")
                Q6_SidelitePanel_SideliteExecutivePanel = Group4_SidelitePanel.Questions.Item("Sidelite Executive Panel")
                Q8_SidelitePanel_SidelitePrestigeMouldingStyle = Group4_SidelitePanel.Questions.Item("Sidelite Prestige Moulding Style")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                If Q5_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", __group, Q5_SidelitePanel_SteelSideliteStyle)
                If Q6_SidelitePanel_SideliteExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", __group, Q6_SidelitePanel_SideliteExecutivePanel)
                If Q8_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", __group, Q8_SidelitePanel_SidelitePrestigeMouldingStyle)
            End If

            If Q5_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV5_SidelitePanel_SteelSideliteStyleAnswer = Q5_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
            If Q6_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV6_SidelitePanel_SideliteExecutivePanelAnswer = Q6_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q8_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Fills the product type fields first and then the two question groups; none of these
        ''' steps reads another step's fields, so only the window assignment must come first.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the window's product type.
    ''' </summary>
    Private Class WindowInfo_WNAIV669
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' Runs only when a window is present; otherwise iPType keeps its default of 0.
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the same six Door Panel and Sidelite Panel questions as the class above, but records
    ''' only the product type, not the base product type.
    ''' </summary>
    Private Class WindowInfo_WNAIV667
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        '
        ' Questions from group: "Door Panel"
        '
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Q3_DoorPanel_ExecutivePanel As Question
        Public QV3_DoorPanel_ExecutivePanelAnswer As String
        Public Q7_DoorPanel_PrestigeMouldingStyle As Question
        Public QV7_DoorPanel_PrestigeMouldingStyleAnswer As String
        '
        ' Questions from group: "Sidelite Panel"
        '
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SteelSideliteStyle As Question
        Public QV5_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q6_SidelitePanel_SideliteExecutivePanel As Question
        Public QV6_SidelitePanel_SideliteExecutivePanelAnswer As String
        Public Q8_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String

        ''' <summary>
        ''' Copies the product type once at construction.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Same per-question local lookup and parent fallback for the three Door Panel questions.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
                Q3_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions.Item("Executive Panel")
                Q7_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions.Item("Prestige Moulding Style")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", __group, Q2_DoorPanel_SteelSlabStyle)
                If Q3_DoorPanel_ExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", __group, Q3_DoorPanel_ExecutivePanel)
                If Q7_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", __group, Q7_DoorPanel_PrestigeMouldingStyle)
            End If

            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV3_DoorPanel_ExecutivePanelAnswer = Q3_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
            If Q7_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                QV7_DoorPanel_PrestigeMouldingStyleAnswer = Q7_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Same resolution for the three Sidelite Panel questions; it is independent of
        ''' InitQuestions1.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group4_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group4_SidelitePanel IsNot Nothing Then
                Q5_SidelitePanel_SteelSideliteStyle = Group4_SidelitePanel.Questions.Item("Steel Sidelite Style")
                Q6_SidelitePanel_SideliteExecutivePanel = Group4_SidelitePanel.Questions.Item("Sidelite Executive Panel")
                Q8_SidelitePanel_SidelitePrestigeMouldingStyle = Group4_SidelitePanel.Questions.Item("Sidelite Prestige Moulding Style")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                If Q5_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", __group, Q5_SidelitePanel_SteelSideliteStyle)
                If Q6_SidelitePanel_SideliteExecutivePanel Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", __group, Q6_SidelitePanel_SideliteExecutivePanel)
                If Q8_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", __group, Q8_SidelitePanel_SidelitePrestigeMouldingStyle)
            End If

            If Q5_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV5_SidelitePanel_SteelSideliteStyleAnswer = Q5_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
            If Q6_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV6_SidelitePanel_SideliteExecutivePanelAnswer = Q6_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q8_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is assigned before any Init method, since each one returns early when oWindow
        ''' is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the Frame group's Sill Extension question and its current backend answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV1083
        Public oWindow As AWindow
        '
        ' Questions from group: "Frame"
        '
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillExtension As Question
        Public QV2_Frame_SillExtensionAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' A window without a Frame group still reaches the parent search below, because the
            ' question field stays Nothing.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillExtension = Group1_Frame.Questions.Item("Sill Extension")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                ' Searched for on the parent only when the local lookup left the question
                ' unresolved.
                If Q2_Frame_SillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", __group, Q2_Frame_SillExtension)
            End If

            If Q2_Frame_SillExtension IsNot Nothing Then
                QV2_Frame_SillExtensionAnswer = Q2_Frame_SillExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures two Frame questions and one Unit Type question; the numeric prefixes do not follow
    ''' group order, so Q5 sits in the Frame group while Q4 sits in Unit Type.
    ''' </summary>
    Private Class WindowInfo_WNAIV427
        Public oWindow As AWindow
        '
        ' Questions from group: "Frame"
        '
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String
        Public Q5_Frame_TransomFrameMaterial As Question
        Public QV5_Frame_TransomFrameMaterialAnswer As String
        '
        ' Questions from group: "Unit Type"
        '
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_AssembledSidelite As Question
        Public QV4_UnitType_AssembledSideliteAnswer As String

        ''' <summary>
        ''' Resolves Sill Type and Transom Frame Material from the Frame group, falling back to the
        ''' parent for each one that is missing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
                Q5_Frame_TransomFrameMaterial = Group1_Frame.Questions.Item("Transom Frame Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", __group, Q2_Frame_SillType)
                If Q5_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", __group, Q5_Frame_TransomFrameMaterial)
            End If

            If Q2_Frame_SillType IsNot Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
            If Q5_Frame_TransomFrameMaterial IsNot Nothing Then
                QV5_Frame_TransomFrameMaterialAnswer = Q5_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves Assembled Sidelite from the Unit Type group; the result is independent of the
        ''' Frame lookups.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_AssembledSidelite = Group3_UnitType.Questions.Item("Assembled Sidelite")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim __group As QuestionGroup = Nothing
                If Q4_UnitType_AssembledSidelite Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembled Sidelite", __group, Q4_UnitType_AssembledSidelite)
            End If

            If Q4_UnitType_AssembledSidelite IsNot Nothing Then
                QV4_UnitType_AssembledSideliteAnswer = Q4_UnitType_AssembledSidelite.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Both question groups are resolved at construction, so the answers reflect the window's
        ''' state at that moment.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV31
        ''' <summary>
        ''' Window whose Color/Finish and Unit Type answers this class exposes through the fields
        ''' below.
        ''' </summary>
        Public oWindow As AWindow
        '
        ' Questions from group: "Color/Finish"
        '
        Public Group1_ColorFinish As QuestionGroup
        ''' <summary>
        ''' Fields for the Color/Finish group: paired Question and answer-string fields, each answer
        ''' left Nothing until it is read from a resolved question.
        ''' </summary>
        Public Q2_ColorFinish_Color As Question
        Public QV2_ColorFinish_ColorAnswer As String
        Public Q3_ColorFinish_Paint As Question
        Public QV3_ColorFinish_PaintAnswer As String
        Public Q4_ColorFinish_ExteriorSlabStandardColor As Question
        Public QV4_ColorFinish_ExteriorSlabStandardColorAnswer As String
        Public Q7_ColorFinish_PaintColor As Question
        Public QV7_ColorFinish_PaintColorAnswer As String
        Public Q8_ColorFinish_ExteriorPaintColor As Question
        Public QV8_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q9_ColorFinish_ExteriorColor As Question
        Public QV9_ColorFinish_ExteriorColorAnswer As String
        Public Q11_ColorFinish_ExteriorFiberglassSlabPainting As Question
        Public QV11_ColorFinish_ExteriorFiberglassSlabPaintingAnswer As String
        Public Q12_ColorFinish_Stain As Question
        Public QV12_ColorFinish_StainAnswer As String
        Public Q13_ColorFinish_Stainingmode As Question
        Public QV13_ColorFinish_StainingmodeAnswer As String
        Public Q14_ColorFinish_ExteriorStainColor As Question
        Public QV14_ColorFinish_ExteriorStainColorAnswer As String
        Public Q15_ColorFinish_FactoryStainColor As Question
        Public QV15_ColorFinish_FactoryStainColorAnswer As String
        '
        ' Questions from group: "Unit Type"
        '
        Public Group5_UnitType As QuestionGroup
        ''' <summary>
        ''' Slab Material and Direct Set Sidelite Options belong to the Unit Type group even though
        ''' their numbers fall between the Color/Finish ones.
        ''' </summary>
        Public Q6_UnitType_SlabMaterial As Question
        Public QV6_UnitType_SlabMaterialAnswer As String
        Public Q10_UnitType_DirectSetSideliteOptions As Question
        Public QV10_UnitType_DirectSetSideliteOptionsAnswer As String

        ''' <summary>
        ''' Copies the window's product type into iPType; with a Nothing window the field keeps its
        ''' default.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType
        End Sub
    End Class

#End Region

End Class
