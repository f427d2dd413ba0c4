' Builds per-window snapshots for the bill-of-materials script. Each nested WindowInfo class takes
' an AWindow, records its product type or shape, and resolves a fixed set of named questions into
' Question references plus the backend names of their current answers. Lookup runs in two stages:
' the window's own question groups are searched first, and only questions still missing are asked
' of the parent window through FindQuestion. Every constructor assigns oWindow before calling the
' initializers, because each initializer returns at once on a Nothing window; that leaves the type
' at NotAWindow and every question and answer field at Nothing. Answers are read only during
' construction, so an instance reflects the answers as they were when it was created.
Option Strict Off


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Generated Code"


    Private Partial Class WindowInfo_WNAE144
        Inherits System.Object

        ''' <summary>
        ''' Defaults to NotAWindow, the value that remains whenever no product type is assigned.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.NotAWindow
        ''' <summary>
        ''' Each CFNotSet flag starts True; no code in these classes ever sets one to False.
        ''' </summary>
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CFNotSet_A11I596C4 As Boolean = True

        ''' <summary>
        ''' The window is stored before the initializer calls so they can read it, and the calls run
        ''' in the same order as in the sibling classes below.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Holds one window's product type plus three style questions, each paired with its answer's
    ''' backend name: two from the Door Panel group and one from the Sidelite Panel group.
    ''' </summary>
    Private Class WindowInfo_WNAE148
        Inherits System.Object

        ''' <summary>
        ''' The window that every lookup reads; the constructor sets it once, and each initializer
        ''' checks it for Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Keeps NotAWindow when the instance was built without a window.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.NotAWindow
        Public CFNotSet_A11I596C2 As Boolean = True
            ''' <summary>
            ''' Paired with the CFNotSet flag above. Both keep their declared defaults, True and
            ''' False, because nothing in this class assigns them.
            ''' </summary>
            Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
            Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
            Public CF_A11I596C4 As Boolean
        ''' <summary>
        ''' Holds only the window's own Door Panel group. It stays Nothing when the questions come
        ''' from the parent instead, so a Nothing group does not mean the questions are missing.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        ''' <summary>
        ''' Backend name of the current answer, taken once at construction. It stays Nothing, not an
        ''' empty string, when the question is found neither on the window nor on its parent.
        ''' </summary>
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Copies the window's ProductType into iPType. With no window it returns early, and iPType
        ''' keeps NotAWindow.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                'init window level CF info
                iPType = oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' Resolves the two Door Panel questions in three steps. It searches the window's own
        ''' group, fills any gaps from the parent window, and then reads the answer of each question
        ''' that was found. The answer reads must come last so that questions supplied by the parent
        ''' also get their answers captured.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                ' The group is looked up by name. A Nothing result is handled by the check below
                ' and leaves both question fields Nothing, which hands them to the parent
                ' fallback.
                Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
                If Group1_DoorPanel IsNot Nothing Then
                    'Door Panel group
                    Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
                    ' Both questions are read from the same group. If Door Panel exists locally
                    ' but lacks one of them, only that one falls through to the parent search.
                    Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions.Item("Prestige Moulding Style")
                End If

                ' Only questions still Nothing after the local search are looked up on the parent,
                ' so a local question always takes priority. Example: the window has no Door Panel
                ' group but its parent does. Group1_DoorPanel stays Nothing, Q2 and Q5 come from
                ' the parent, and their answers are read below.
                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    ' The field is passed as FindQuestion's question argument and is tested
                    ' afterwards to decide whether an answer is read. grp is shared by both calls,
                    ' and its value is not read afterwards.
                    If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", grp, Q2_DoorPanel_SteelSlabStyle)
                    If Q5_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", grp, Q5_DoorPanel_PrestigeMouldingStyle)
                End If


                ' The answer comes from whichever question was found, local or parent. A question
                ' found nowhere leaves its answer field at its default.
                If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
                If Q5_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' Uses the same two-stage lookup as InitQuestions1, but for the Sidelite Panel group and
        ''' its single Steel Sidelite Style question. The two methods share only oWindow and write
        ''' separate fields.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
                If Group3_SidelitePanel IsNot Nothing Then
                    'Sidelite Panel group
                    Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
                End If

                ' The Sidelite fallback is independent of the Door Panel one, so a window may take
                ' its Door Panel questions locally and its Sidelite question from the parent.
                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", grp, Q4_SidelitePanel_SteelSideliteStyle)
                End If


                ' The answer is read once here, so later changes to the question's answer are not
                ' reflected in this instance.
                If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' The assignment must come before the initializers, since each returns early on a Nothing
        ''' window. The three initializers write separate fields, so their order among themselves
        ''' does not change the result.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Declares the same fields and performs the same lookups as WindowInfo_WNAE148, question for
    ''' question, so both classes produce identical values for the same window.
    ''' </summary>
    Private Class WindowInfo_WNAE152
        Inherits System.Object

        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.NotAWindow
        Public CFNotSet_A11I596C2 As Boolean = True
            Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
            Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
            Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Reads only ProductType; nothing else at window level is captured.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                'init window level CF info
                iPType = oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' A question present locally is never replaced by the parent's copy, even if the parent's
        ''' answer differs.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
                If Group1_DoorPanel IsNot Nothing Then
                    'Door Panel group
                    Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
                    ' Both Door Panel questions come from one group reference, so each one falls
                    ' back to the parent on its own.
                    Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions.Item("Prestige Moulding Style")
                End If

                ' The parent search runs only when a parent exists. A top-level window with no
                ' local Door Panel group ends with both questions and answers Nothing.
                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", grp, Q2_DoorPanel_SteelSlabStyle)
                    If Q5_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", grp, Q5_DoorPanel_PrestigeMouldingStyle)
                End If


                If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
                If Q5_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' Fills Group3_SidelitePanel, Q4 and QV4 only.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
                If Group3_SidelitePanel IsNot Nothing Then
                    'Sidelite Panel group
                    Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    ' As in the Door Panel search, grp serves only as an argument slot and is not
                    ' read afterwards.
                    If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", grp, Q4_SidelitePanel_SteelSideliteStyle)
                End If


                ' QV4 is set only when Q4 resolved; otherwise it keeps its default.
                If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' Runs all three initializers, so the product type, the Door Panel questions and the
        ''' Sidelite question are all captured before the instance is used.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Covers only the Sidelite Panel group and reads two questions from it, the steel sidelite
    ''' style and the sidelite prestige moulding style. There is no Door Panel group and no second
    ''' question initializer.
    ''' </summary>
    Private Class WindowInfo_WNAE156
        Inherits System.Object

        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.NotAWindow
        Public CFNotSet_A11I596C2 As Boolean = True
            Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
            Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
            Public CF_A11I596C4 As Boolean
        ''' <summary>
        ''' Numbered 1 here, although the Sidelite group is numbered 3 in the classes above. The
        ''' numbering in these field names is per class and carries no meaning across classes.
        ''' </summary>
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SteelSideliteStyle As Question
        Public QV2_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q3_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV3_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String

        ''' <summary>
        ''' Same product-type capture as the other classes; a missing window leaves NotAWindow.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                'init window level CF info
                iPType = oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' Uses one local group lookup and one parent fallback pass for both Sidelite questions.
        ''' Each question falls back on its own when it is absent locally.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group1_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
                If Group1_SidelitePanel IsNot Nothing Then
                    'Sidelite Panel group
                    Q2_SidelitePanel_SteelSideliteStyle = Group1_SidelitePanel.Questions.Item("Steel Sidelite Style")
                    ' Here the moulding question is named Sidelite Prestige Moulding Style, not
                    ' Prestige Moulding Style as in the Door Panel classes, so the two never
                    ' resolve to the same question.
                    Q3_SidelitePanel_SidelitePrestigeMouldingStyle = Group1_SidelitePanel.Questions.Item("Sidelite Prestige Moulding Style")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q2_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", grp, Q2_SidelitePanel_SteelSideliteStyle)
                    ' Passes the same group name with a different question name, so both lookups
                    ' search the parent's Sidelite Panel group.
                    If Q3_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", grp, Q3_SidelitePanel_SidelitePrestigeMouldingStyle)
                End If


                ' Both answers are read only after the parent pass, so a question supplied by the
                ' parent still yields an answer.
                If Q2_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV2_SidelitePanel_SteelSideliteStyleAnswer = Q2_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
                If Q3_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then QV3_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q3_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName


            End If
        End Sub



        ''' <summary>
        ''' Calls only InitOtherFields and InitQuestions1, matching the single question group this
        ''' class resolves.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            ' With no window, all four Sidelite fields stay Nothing and iPType stays NotAWindow.
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Records the window's Shape rather than its ProductType and resolves the single Unit Type
    ''' question. That question has the same name as its group.
    ''' </summary>
    Private Class WindowInfo_WNAE125
        Inherits System.Object

        Public oWindow As AWindow
        ''' <summary>
        ''' A WindowTypes value, unlike the ProductTypes fields in the other classes, and it starts
        ''' at that enum's NotAWindow member.
        ''' </summary>
        Public iShape As WindowTypes = WindowTypes.NotAWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Copies Shape into iShape. With no window, iShape keeps its NotAWindow default.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                'init window level CF info
                iShape = oWindow.Shape
            End If
        End Sub

        ''' <summary>
        ''' Uses the same local-then-parent pattern for a single question in the Unit Type group.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
                If Group1_UnitType IsNot Nothing Then
                    'Unit Type group
                    Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    ' The group and question names are both Unit Type, matching the local lookup
                    ' above.
                    If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", grp, Q2_UnitType_UnitType)
                End If


                ' QV2 is filled only once Q2 is known to be non-Nothing, so its
                ' CurrentAnswerBackendName is never read through a missing question.
                If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName


            End If
        End Sub



        ''' <summary>
        ''' Calls InitOtherFields and then InitQuestions1; the second does not read iShape, so their
        ''' order does not affect the result.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Has no type field and no InitOtherFields. It only resolves two Unit Type questions, the
    ''' direct-set sidelite options and the unit type itself.
    ''' </summary>
    Private Class WindowInfo_WNAE138
        Inherits System.Object

        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Both questions come from the Unit Type group, and each one that is absent locally is
        ''' searched on the parent on its own.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
                If Group1_UnitType IsNot Nothing Then
                    'Unit Type group
                    Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions.Item("Direct Set Sidelite Options")
                    Q3_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    ' The sidelite options question is looked up under the Unit Type group, not
                    ' Sidelite Panel, on the parent as well as locally.
                    If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", grp, Q2_UnitType_DirectSetSideliteOptions)
                    If Q3_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", grp, Q3_UnitType_UnitType)
                End If


                If Q2_UnitType_DirectSetSideliteOptions IsNot Nothing Then QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
                ' The Unit Type answer is captured here as in WindowInfo_WNAE125, but in a field
                ' numbered 3.
                If Q3_UnitType_UnitType IsNot Nothing Then QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Stores the window and resolves the questions; there is no window-level field to fill.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Performs the same Door Panel and Sidelite lookups as WindowInfo_WNAE148 and adds a fourth
    ''' flag pair, C1. All four pairs keep their defaults in this class.
    ''' </summary>
    Private Class WindowInfo_WNAE139
        Inherits System.Object

        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.NotAWindow
        ''' <summary>
        ''' The C1 pair has the same defaults as the others, True for the not-set flag and False for
        ''' the value.
        ''' </summary>
        Public CFNotSet_A11I596C1 As Boolean = True
            Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
            Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
            Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
            Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                'init window level CF info
                iPType = oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' Its Door Panel resolution matches WindowInfo_WNAE148's, so the same window gives the
        ''' same questions and answers.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
                If Group1_DoorPanel IsNot Nothing Then
                    'Door Panel group
                    Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
                    Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions.Item("Prestige Moulding Style")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", grp, Q2_DoorPanel_SteelSlabStyle)
                    If Q5_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", grp, Q5_DoorPanel_PrestigeMouldingStyle)
                End If


                If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
                If Q5_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' The Sidelite lookup writes only Group3, Q4 and QV4 and does not touch the Door Panel
        ''' fields.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
                If Group3_SidelitePanel IsNot Nothing Then
                    'Sidelite Panel group
                    Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", grp, Q4_SidelitePanel_SteelSideliteStyle)
                End If


                If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' Initialization order and effects are identical to WindowInfo_WNAE148's constructor.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Has the same shape as WindowInfo_WNAE139: four flag pairs, two Door Panel questions and one
    ''' Sidelite question.
    ''' </summary>
    Private Class WindowInfo_WNAE143
        Inherits System.Object

        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.NotAWindow
        Public CFNotSet_A11I596C1 As Boolean = True
            Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
            Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
            Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
            Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                'init window level CF info
                iPType = oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' A local question takes priority, and the parent is consulted only for questions still
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
                If Group1_DoorPanel IsNot Nothing Then
                    'Door Panel group
                    Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
                    Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions.Item("Prestige Moulding Style")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", grp, Q2_DoorPanel_SteelSlabStyle)
                    If Q5_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", grp, Q5_DoorPanel_PrestigeMouldingStyle)
                End If


                If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
                If Q5_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' With no parent and no local Sidelite group, Q4 and QV4 stay Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
                If Group3_SidelitePanel IsNot Nothing Then
                    'Sidelite Panel group
                    Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", grp, Q4_SidelitePanel_SteelSideliteStyle)
                End If


                If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' The window is assigned first so that every initializer sees it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Identical to WindowInfo_WNAE139 and WindowInfo_WNAE143 in its fields, lookups and
    ''' initialization order.
    ''' </summary>
    Private Class WindowInfo_WNAE147
        Inherits System.Object

        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.NotAWindow
        Public CFNotSet_A11I596C1 As Boolean = True
            Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
            Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
            Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
            Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Copies ProductType, or keeps NotAWindow when no window was given.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                'init window level CF info
                iPType = oWindow.ProductType
            End If
        End Sub

        ''' <summary>
        ''' Door Panel questions are resolved locally, then on the parent, then their answers are
        ''' read.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
                If Group1_DoorPanel IsNot Nothing Then
                    'Door Panel group
                    Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
                    Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions.Item("Prestige Moulding Style")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q2_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", grp, Q2_DoorPanel_SteelSlabStyle)
                    If Q5_DoorPanel_PrestigeMouldingStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", grp, Q5_DoorPanel_PrestigeMouldingStyle)
                End If


                If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
                If Q5_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' Sidelite resolution follows the same pattern, independently of the Door Panel results.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            Else
                Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
                If Group3_SidelitePanel IsNot Nothing Then
                    'Sidelite Panel group
                    Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
                End If

                If oWindow.ParentWindow IsNot Nothing Then
                    ' parent window is available, get questions from parent window (as in Top-Level mode)
                    Dim grp As QuestionGroup = Nothing
                    If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", grp, Q4_SidelitePanel_SteelSideliteStyle)
                End If


                If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName


            End If
        End Sub

        ''' <summary>
        ''' Runs the same three-step initialization as the matching classes above, so an instance
        ''' holds the window's answers as of its construction.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
#End Region


End Class
