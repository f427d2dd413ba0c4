' Nested per-window classes take one AWindow and record its product type plus the current backend
' answer names of fixed door-panel and sidelite-panel questions. Each constructor stores the
' window, then runs InitOtherFields followed by the InitQuestions methods. Every one of those
' returns at once on a Nothing window, so fields keep their defaults. A question is looked up
' first in the window's own named group, and only if that yields Nothing and a parent window
' exists is it sought on the parent through FindQuestion. Answer names are copied once at
' construction, so later answer changes are not reflected in an existing instance.
Imports System.Math

Imports WeltaRia.DataLibrary
Imports WeltaRia.Enumerations
Imports WeltaRia.Utilities
Imports DecimalType = WeltaRia.Utilities.ZALDETIADecimal

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE141

        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Starts True, the not-yet-set state its name describes; none of the methods in this class
        ''' assign it.
        ''' </summary>
        Public CFNotSet_A11I596C3 As Boolean = True

        Public CFNotSet_A11I596C4 As Boolean = True

        ''' <summary>
        ''' Fills the sidelite style question and its answer name. The window's own "Sidelite Panel"
        ''' group is tried first and the parent window second. The answer is copied only when a
        ''' question was found, so it stays Nothing when neither source has one.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub


            ' If the group indexer gives Nothing, the inner lookup is skipped and Q4 stays
            ' Nothing, which is what lets the parent fallback below run.
            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If


            ' The parent is consulted only for a question the window itself lacked, so a locally
            ' found question is never replaced by the parent's. Example: the window has no
            ' "Sidelite Panel" group but the parent does. Group3 then stays Nothing while Q4 ends
            ' up referring to the parent's question.
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                ' tempGroup is a scratch variable passed to FindQuestion and then discarded.
                ' Group3 is therefore not updated by the parent search, even when the question
                ' comes from there.
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If


            ' Reading CurrentAnswerBackendName once here makes the answer field a snapshot taken
            ' during construction rather than a live view of the question.
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' oWindow must be assigned before the Init calls, because each of them exits immediately
        ''' when it is Nothing. Calling them first would leave every field at its default.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Caches, for one window, the door slab style and sidelite style questions with their answer
    ''' names, and the window's product type.
    ''' </summary>
    Private Class WindowInfo_WNAE145

        ''' <summary>
        ''' Source window for every Init method; a Nothing value makes the instance keep only
        ''' default field values.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts at ProductTypes value 0 and keeps it when the window is Nothing, because
        ''' InitOtherFields exits before copying.
        ''' </summary>
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Each CFNotSet_ field starts True and its CF_ partner starts False, so every pair begins
        ''' in the not-yet-set state. No method in this class changes either one.
        ''' </summary>
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean

        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        ''' <summary>
        ''' Group fields hold only the window's own group. A question found on the parent window
        ''' leaves its group field Nothing even though the question field is set.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        ''' <summary>
        ''' QV fields keep the answer's backend name, not the Question object. They remain Nothing
        ''' when the question was found neither locally nor on the parent.
        ''' </summary>
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Copies the window's product type. With a Nothing window, iPType keeps its initial 0.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves the door slab style question in three steps: local "Door Panel" group, then the
        ''' parent window, then the answer copy. InitQuestions2 repeats the same steps for the
        ''' sidelite question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub


            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                ' The Is Nothing guard runs the parent search only when the local group was
                ' missing or lacked this question.
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", tempGroup, Q2_DoorPanel_SteelSlabStyle)
            End If


            ' Without this check, a question found nowhere would throw on the property read. With
            ' it, the answer string simply stays Nothing.
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Independent of InitQuestions1: the two methods touch disjoint fields, so their relative
        ''' order does not change the results.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub


            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If


            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Order matters only for oWindow, which must be set first. The three Init calls share no
        ''' fields and only read from the window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Same fields and lookup sequence as WindowInfo_WNAE145: two questions, each resolved locally
    ''' first and then through the parent window.
    ''' </summary>
    Private Class WindowInfo_WNAE149

        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Both flag pairs start as CFNotSet True and CF False; nothing in this class flips them.
        ''' </summary>
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean

        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Product type is read once at construction; later changes to the window's type are not
        ''' seen by this instance.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub


            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                ' When the parent also lacks the question, Q2 stays Nothing and the answer step
                ' below skips it.
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", tempGroup, Q2_DoorPanel_SteelSlabStyle)
            End If


            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The sidelite group is looked up by name even if InitQuestions1 found nothing, so each
        ''' panel's questions resolve independently.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub


            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If


            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Constructed with a Nothing window, the instance ends with iPType 0 and every group,
        ''' question and answer field Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Another window snapshot with the same two questions, the same two flag pairs and the same
    ''' local-then-parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNAE153

        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean

        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub


            ' A window lacking the "Door Panel" group leaves Group1 Nothing, and the slab style
            ' question must then come from the parent window or stay unset.
            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", tempGroup, Q2_DoorPanel_SteelSlabStyle)
            End If


            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Mirrors InitQuestions1 for the sidelite style question; a local hit skips the parent
        ''' search entirely.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub


            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If


            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Runs the three initialisers in a fixed order after storing the window. None takes
        ''' arguments, so all of them read the window through the field.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Same two-question snapshot layout, with flag pairs for C3 and C4.
    ''' </summary>
    Private Class WindowInfo_WNAE157

        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean

        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub


            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                ' FindQuestion receives the group name and question name separately, so the parent
                ' search is keyed by both, matching the local two-level lookup.
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", tempGroup, Q2_DoorPanel_SteelSlabStyle)
            End If


            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub


            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If


            ' The parent fallback is skipped for top-level windows whose ParentWindow is Nothing.
            ' An unresolved question then simply leaves its answer unset.
            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If


            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' The constructor is the only place these initialisers run; an instance is never refreshed
        ''' after it is built.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Caches the door slab style and sidelite style questions like the classes above, but carries
    ''' only the C4 flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAE142

        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Starts True with CF_A11I596C4 False; this class has no C3 pair.
        ''' </summary>
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub


            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                ' A locally found slab style question keeps priority; the parent search only fills
                ' a gap.
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", tempGroup, Q2_DoorPanel_SteelSlabStyle)
            End If


            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The sidelite question and answer are filled independently of the door panel result, so
        ''' one can be set while the other stays Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub


            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If


            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' The window is stored before the initialisers run, since each one returns early on
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Caches two questions from a single "Sidelite Panel" group, steel sidelite style and prestige
    ''' moulding style, with four flag pairs C1 to C4. Only InitOtherFields and InitQuestions1 exist
    ''' here.
    ''' </summary>
    Private Class WindowInfo_WNAE155

        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' All four CFNotSet_ flags start True and all four CF_ values start False; no method here
        ''' assigns them.
        ''' </summary>
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean

        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean

        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean

        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        ''' <summary>
        ''' Single group field shared by both questions; it stays Nothing when the window lacks the
        ''' group, even if the parent supplies both questions.
        ''' </summary>
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SteelSideliteStyle As Question
        Public QV2_SidelitePanel_SteelSideliteStyleAnswer As String

        Public Q3_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV3_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' One pass resolves both sidelite questions. Each question falls back to the parent
        ''' separately, so one can come from the window and the other from the parent.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub


            Group1_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group1_SidelitePanel IsNot Nothing) Then
                ' Both lookups depend on the same group, so a missing group leaves both questions
                ' for the parent fallback.
                Q2_SidelitePanel_SteelSideliteStyle = Group1_SidelitePanel.Questions("Steel Sidelite Style")
                Q3_SidelitePanel_SidelitePrestigeMouldingStyle = Group1_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q2_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q2_SidelitePanel_SteelSideliteStyle)
                ' Both parent searches reuse the scratch tempGroup. Each call is guarded by its
                ' own Is Nothing test, so an already found question is never searched again.
                If (Q3_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", tempGroup, Q3_SidelitePanel_SidelitePrestigeMouldingStyle)
            End If

            If Q2_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV2_SidelitePanel_SteelSideliteStyleAnswer = Q2_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
            ' Each answer is copied under its own check, so the moulding answer can be Nothing
            ' while the style answer is set, or the reverse.
            If Q3_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                QV3_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q3_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Only two initialisers are called, because every question this class holds is resolved by
        ''' InitQuestions1.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Caches three questions: slab style and prestige moulding style from "Door Panel", and steel
    ''' sidelite style from "Sidelite Panel". It also holds three flag pairs, C2 to C4.
    ''' </summary>
    Private Class WindowInfo_WNAE140

        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        ''' <summary>
        ''' Each CFNotSet_ field begins True and each CF_ field begins False; the class's methods
        ''' leave them unchanged.
        ''' </summary>
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean

        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean

        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String

        ''' <summary>
        ''' Numbered Q5 but held in the door panel group; it is filled by InitQuestions1, not
        ''' InitQuestions2.
        ''' </summary>
        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves both door panel questions. The group is fetched once, and each question's
        ''' parent fallback is decided separately.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub


            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
                Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions("Prestige Moulding Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", tempGroup, Q2_DoorPanel_SteelSlabStyle)
                ' Reuses the same tempGroup as the slab style search; the value left in it is
                ' ignored either way.
                If (Q5_DoorPanel_PrestigeMouldingStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", tempGroup, Q5_DoorPanel_PrestigeMouldingStyle)
            End If

            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            ' The moulding answer is copied only if its question resolved, independent of the slab
            ' style result.
            If Q5_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Handles the sidelite panel separately, so a missing door panel group does not prevent
        ''' the sidelite question from resolving.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub


            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If


            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' The window is set first, then the type, door panel and sidelite panel fields are filled
        ''' in that order.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    Partial Private Class WindowInfo_WNAE144

        ''' <summary>
        ''' Window read by each Init method, all of which exit early when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' The CF_ fields here have no CFNotSet_ partner declared alongside them and start at the
        ''' Boolean default False.
        ''' </summary>
        Public CF_A11I596C2 As Boolean

        Public CF_A11I596C3 As Boolean

        Public CF_A11I596C4 As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String

        ''' <summary>
        ''' Prestige moulding style question for the door panel. Like the slab style question, it is
        ''' resolved locally first and then from the parent.
        ''' </summary>
        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Copies the window's product type into iPType when a window is present.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Fetches the "Door Panel" group once and reads both questions from it, then fills any
        ''' gaps from the parent window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub


            Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If (Group1_DoorPanel IsNot Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
                Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions("Prestige Moulding Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", tempGroup, Q2_DoorPanel_SteelSlabStyle)
                ' Each parent lookup is skipped when its question was already found, so local
                ' answers take precedence.
                If (Q5_DoorPanel_PrestigeMouldingStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", tempGroup, Q5_DoorPanel_PrestigeMouldingStyle)
            End If

            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            ' The answer stays Nothing when the moulding question resolved neither locally nor on
            ' the parent.
            If Q5_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the sidelite style question on its own, local group first and then the parent
        ''' window. The answer string is set only when a question was found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub


            Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If (Group3_SidelitePanel IsNot Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If


            If (Me.oWindow.ParentWindow IsNot Nothing) Then
                Dim tempGroup As QuestionGroup = Nothing

                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", tempGroup, Q4_SidelitePanel_SteelSideliteStyle)
            End If


            ' The answer name is captured once, so later edits to the question are not seen
            ' through this field.
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

    End Class

End Class
