' Wraps configurator windows in small holder classes that resolve a fixed set of named questions
' and cache both the Question objects and their current backend answer names in public fields. The
' constructors store the window and then run InitQuestions1 and InitQuestions2 in that order. Both
' methods return at once when the window is Nothing, so in that case every field stays Nothing. A
' question is first looked up in a named group of the window itself, and only if that leaves it
' Nothing is it searched for in the parent window through FindQuestion. The door holders read a
' door glass family, a glass quantity and a unit type, while the sidelite holders read the
' sidelite counterparts plus the same unit type; the answer strings are a snapshot taken when the
' init methods run.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Data.Global.Enumerations
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.MaterialAccess
Imports WeltaRia.Global.Enumerations

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region "Window Classes"


    Partial Private Class WindowInfo_WNAE267

        ''' <summary>
        ''' Resolves the two door panel questions and snapshots their backend answer names. It reads
        ''' oWindow, so the constructor must assign that field before calling it.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Guard for a holder built with Nothing: every question and answer field then keeps
            ' its default of Nothing instead of raising on the lookups below.
            If oWindow Is Nothing Then Exit Sub

            ' The lookup is local first. The group is taken from this window's own QuestionGroups
            ' collection by its display name, and the check that follows handles a group that
            ' resolves to Nothing.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                ' Both questions come from the same local group. If the group exists but lacks one
                ' of them, only that one falls through to the parent search. For example, a local
                ' Door Glass Family with no local Glass Quantity keeps Q2 from here and fetches Q3
                ' from the parent.
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' Fallback for windows nested under another. Without a parent there is nowhere else to
            ' look, so questions not found locally stay Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Scratch target for the group argument of FindQuestion. Both calls share it and
                ' nothing reads it afterwards, so only the question arguments matter here.
                Dim tmpGroup As QuestionGroup = Nothing
                ' The parent is searched only when the local lookup failed, so a question defined
                ' on this window wins over one of the same name higher up.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    ' Group and question names are plain strings that must match the parent's
                    ' definitions as spelled here. The question field is handed over so the parent
                    ' search can supply it.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' Answer capture runs after both lookup stages, so it covers a question from either
            ' source. When neither stage found one, the answer field is left Nothing.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                ' Stores the backend name of the answer current at this moment, not a live link. A
                ' later change to the answer does not show up in this field unless it is assigned
                ' again.
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Same two-stage lookup for the unit type question, kept in its own method. It runs second
        ''' in the constructor but reads nothing that InitQuestions1 sets.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            ' InitQuestions1 returning early does not stop the constructor from calling this
            ' method, so it needs its own guard.
            If oWindow Is Nothing Then Exit Sub
            ' Looks up the Unit Type group on this window. A Nothing result skips straight to the
            ' parent search.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    ' Both names read Unit Type: the first names the group in the parent and the
                    ' second names the question inside it.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            ' Q5 may still be Nothing if neither window defines it. The check keeps QV5 at Nothing
            ' instead of dereferencing a missing question.
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Builds the holder eagerly. All lookups and answer snapshots happen during construction,
        ''' and callers then read the public fields directly.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Must come before both init calls because they read oWindow and bail out when it is
            ' Nothing.
            Me.oWindow = oWindow
            ' Door panel questions are resolved before the unit type question. Neither step reads
            ' the other's results, so the order only decides which lookups run first.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holder for another window that asks the same door panel and unit type questions. Its fields
    ''' are filled by the constructor's calls and are public so the enclosing script can read them
    ''' directly.
    ''' </summary>
    Private Class WindowInfo_WNAE257
        ''' <summary>
        ''' Window whose questions are resolved. A Nothing value leaves every other field at
        ''' Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Set only from the local lookup, never from the parent search. It can therefore be
        ''' Nothing even when the questions below were found.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        ''' <summary>
        ''' Door glass family question from this window or, failing that, from the parent.
        ''' </summary>
        Public Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Backend answer name of Q2 captured at construction, or Nothing when Q2 was not found.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        ''' <summary>
        ''' Unit Type group from the local lookup only. The group the parent search passes back goes
        ''' to a temporary that is discarded.
        ''' </summary>
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Door panel lookup for this holder: local group first, then the parent window for
        ''' whichever of the two questions is still Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' An absent window ends the method before any collection is touched.
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                ' A name the group does not resolve leaves its field Nothing, which is what
                ' triggers the parent search below.
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    ' Example: when this window has no Door Panel group, Group1 is Nothing and
                    ' both questions are still Nothing. Both are then requested from the parent
                    ' under the Door Panel group name.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' Runs whether the question came from here or from the parent, since it only tests the
            ' field.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Unit type lookup for this holder, run by the constructor after the door panel lookup.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            ' No answer is read for a question that was never found, so QV5 stays Nothing in that
            ' case.
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Eager construction: the window is stored, then both lookup passes fill the fields.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Another door window holder with the same groups, questions and lookup order as the ones
    ''' above.
    ''' </summary>
    Private Class WindowInfo_WNAE258
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Holds a string snapshot, so comparing it later reflects the answer at construction time,
        ''' not the current one.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Two-stage resolution of the door panel questions, local group first and parent window
        ''' second.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' A top-level window has no parent, so only questions present in its own groups can be
            ' resolved.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Declared fresh on each call and never read, so whatever group FindQuestion
                ' reports has no effect on this holder.
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' Answer names are read only after lookup is complete, so a parent-supplied question
            ' is treated the same as a local one.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Unit type resolution, using the same group-name and question-name pair for both stages.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window must be stored first, since both init methods test oWindow before doing
        ''' anything.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door window holder following the same pattern. Fields are public and filled once by the
    ''' constructor.
    ''' </summary>
    Private Class WindowInfo_WNAE259
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        ''' <summary>
        ''' Question object kept alongside its answer name so callers can still reach the live
        ''' question after construction.
        ''' </summary>
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Resolves Door Glass Family and Glass Quantity, falling back to the parent for each one
        ''' independently.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                ' Each question is checked on its own, so one found locally and one found in the
                ' parent is a valid outcome.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            ' Only reached with a non-Nothing window, because the guard at the top exits first.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Constructor runs both passes in sequence. The holder is complete as soon as it returns.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door window holder with the same question set and lookup order.
    ''' </summary>
    Private Class WindowInfo_WNAE264
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        ''' <summary>
        ''' Backend answer name for the unit type, or Nothing when no window in the lookup chain
        ''' defines it.
        ''' </summary>
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Door panel pass: fills Group1, Q2 and Q3 from this window, then asks the parent for any
        ''' question still missing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    ' Runs even if the Door Glass Family search above failed, since each question
                    ' is looked up separately.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' The group lookup has no effect on the questions unless it yields a group.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Same construction order as the other holders: store the window, then door panel pass,
        ''' then unit type pass.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door window holder with identical lookups, kept as its own class so each window has its own
    ''' typed fields.
    ''' </summary>
    Private Class WindowInfo_WNAE260
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Local then parent lookup for the two door panel questions, followed by answer capture.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    ' Passes the field itself, so a question found in the parent replaces the
                    ' Nothing left by the local stage.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' Local Unit Type group. If it is missing, only the parent can supply the question.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Construction fills every field it can; fields for unresolved questions remain Nothing
        ''' for callers to check.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door window holder with the same door panel and unit type questions.
    ''' </summary>
    Private Class WindowInfo_WNAE261
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        ''' <summary>
        ''' Captured answer name; callers should treat Nothing as "no question found" rather than as
        ''' an answer.
        ''' </summary>
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Door panel pass for this holder, with the same local-first rule.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' Snapshot of the door glass family answer, taken once all lookups have finished.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Unit type pass, independent of the door panel results.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Initialises eagerly, in the same order as the other holders.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Sidelite variant: instead of the door panel questions it resolves the Sidelite Panel group
    ''' and its two glass questions, plus the same Unit Type question.
    ''' </summary>
    Private Class WindowInfo_WNAE251
        Public oWindow As AWindow
        ''' <summary>
        ''' Local Sidelite Panel group. Like the door group fields, the parent search never sets it.
        ''' </summary>
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        ''' <summary>
        ''' Backend answer for the sidelite glass quantity, captured as a string at construction.
        ''' </summary>
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Resolves Sidelite Glass Family and Sidelite Glass Quantity, first from this window's
        ''' Sidelite Panel group, then from the parent for any still missing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                ' The question names carry the Sidelite prefix, unlike the door holders' Glass
                ' Quantity. Renaming either side breaks the match silently and leaves the field
                ' Nothing.
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    ' The parent is searched under the Sidelite Panel group name, so a parent that
                    ' only has a Door Panel group supplies nothing here.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpGroup, Q2_SidelitePanel_SideliteGlassFamily)
                End If
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", tmpGroup, Q3_SidelitePanel_SideliteGlassQuantity)
                End If
            End If
            ' Reads the answer only for a question that was actually found in one of the two
            ' windows.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Unit type pass, identical in behaviour to the door holders' second pass.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, then resolves the sidelite questions before the unit type question.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Second sidelite holder with the same groups, questions and lookup order.
    ''' </summary>
    Private Class WindowInfo_WNAE252
        Public oWindow As AWindow
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        ''' <summary>
        ''' Unit type answer snapshot, Nothing when neither window defines the question.
        ''' </summary>
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Sidelite panel pass: local group lookup, parent fallback per question, then answer
        ''' capture.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpGroup, Q2_SidelitePanel_SideliteGlassFamily)
                End If
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                    ' Only called when the local group lacked Sidelite Glass Quantity or the group
                    ' itself was missing.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", tmpGroup, Q3_SidelitePanel_SideliteGlassQuantity)
                End If
            End If
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then
                QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Unit type pass with its own null guard, since the constructor calls it regardless of the
        ''' first pass.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If
            End If
            If Q5_UnitType_UnitType IsNot Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Eager construction, so every field is settled before any caller sees the holder.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE253
        ''' <summary>
        ''' Window whose sidelite and unit type questions this holder exposes.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Sidelite Panel group of the window, held for the same question lookups as the other
        ''' sidelite holders.
        ''' </summary>
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        ''' <summary>
        ''' Sidelite glass quantity question. The matching answer name is kept in the field after
        ''' it.
        ''' </summary>
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        ''' <summary>
        ''' Backend answer name for the unit type question, as a string value rather than a live
        ''' link.
        ''' </summary>
        Public QV5_UnitType_UnitTypeAnswer As String

    End Class


#End Region

End Class
