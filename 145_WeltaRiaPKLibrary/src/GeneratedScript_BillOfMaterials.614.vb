' Each nested class takes one configuration window and, in its constructor, caches the question
' groups and questions it needs, plus a snapshot of their current answers, so other code can read
' plain fields instead of repeating lookups. Each InitQuestions method runs in three passes. It
' first looks up a group by name on the window itself. It then asks the parent window for any
' question still Nothing, and finally copies the answer out of each question that was found. The
' constructor stores the window before calling any Init method, because every Init method exits at
' once when no window is held; unresolved fields stay Nothing or keep their declared default.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.DataServices
Imports ZALDETIA.Utilities
Imports WeltaRia.ClassLibrary


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE235

        ''' <summary>
        ''' Resolves the Unit Type question of the Unit Type group and caches the backend name of
        ''' its answer. The window's own group is tried first, and the parent window is asked only
        ''' when that lookup leaves the question Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            ' Without a window there is nothing to look up, so the Unit Type fields are left as
            ' they are.
            If (oWindow Is Nothing) Then Exit Sub

            ' The group may be absent on this window; the Nothing check below keeps the question
            ' lookup from running against a missing group.
            Group4_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions.Item("Unit Type")
            End If

            ' Fallback: only a question still Nothing after the local lookup is searched for
            ' through the parent, by group name and question name.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch variable for the group the parent lookup works with; only the question
                ' is kept in a field, never this group.
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q5_UnitType_UnitType)
            End If

            ' If the question was found in neither place, the answer field is not assigned here,
            ' so a Nothing answer covers the not-found case.
            If Not Q5_UnitType_UnitType Is Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window must be stored before the Init calls, because each of them exits at once when
        ''' oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Glass Quantity and Door Glass Family questions of the Door Panel group and the
    ''' Unit Type question of one window, each with the backend name of its current answer.
    ''' </summary>
    Private Class WindowInfo_WNAE236
        ''' <summary>
        ''' Window all lookups run against. When it is Nothing, every other field keeps its default
        ''' of Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As WeltaRia.Question
        ''' <summary>
        ''' Backend answer name as read during construction; nothing here refreshes it, so picking
        ''' up a later change to the answer takes a new instance.
        ''' </summary>
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Q3_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV3_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Fills the two Door Panel questions and their answers. It tries a local group lookup,
        ''' then a parent fallback for whatever is still Nothing, then copies the answer of whatever
        ''' was found.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            ' When the group is missing, both questions stay Nothing at this point and are left to
            ' the parent fallback below.
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
                Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' One scratch group variable is handed to both parent lookups, so the second call
                ' starts with whatever the first one left in it.
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' Each question falls back on its own. For example, if Glass Quantity was found
                ' locally but Door Glass Family was not, only the second FindQuestion call runs.
                If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q2_DoorPanel_GlassQuantity)
                If Q3_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q3_DoorPanel_DoorGlassFamily)
            End If

            ' Answers are copied only after both lookup passes, so a question found through the
            ' parent is read the same way as a local one.
            If Not Q2_DoorPanel_GlassQuantity Is Nothing Then
                QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then
                QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves the Unit Type question with the same local-then-parent order as InitQuestions1;
        ''' it touches none of the Door Panel fields.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions.Item("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' With no parent window and no local match, Q5 stays Nothing, and so does its
                ' answer.
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q5_UnitType_UnitType)
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is assigned first because both Init methods bail out on a Nothing window.
        ''' InitQuestions1 and InitQuestions2 fill disjoint fields, so either could run first.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the same three questions as the class above, resolved by the same local lookup, parent
    ''' fallback and answer copy.
    ''' </summary>
    Private Class WindowInfo_WNAE237
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Q3_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV3_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            ' The group name "Door Panel" is repeated in the parent lookups below; both places
            ' must use the same spelling for the fallback to find the same question.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
                Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' Runs only when Glass Quantity was not found in the local group, including the
                ' case where the whole group was missing.
                If Q2_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q2_DoorPanel_GlassQuantity)
                If Q3_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q3_DoorPanel_DoorGlassFamily)
            End If

            ' The answer copies come last so that questions filled by either lookup pass get an
            ' answer value.
            If Not Q2_DoorPanel_GlassQuantity Is Nothing Then
                QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then
                QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions.Item("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q5_UnitType_UnitType)
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, then fills the Door Panel fields and after them the Unit Type fields;
        ''' both calls return early when the window is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Covers the same three questions as the two classes above, but Door Glass Family is numbered
    ''' Q2 and Glass Quantity Q3. Code reading these fields must go by name, not by number.
    ''' </summary>
    Private Class WindowInfo_WNAE238
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_UnitType As WeltaRia.Question
        Public QV5_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' Door Glass Family is looked up first here, and that order carries into the
                ' parent lookups below.
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions.Item("Glass Quantity")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' The shared scratch group is first filled by this Door Glass Family lookup, and
                ' the Glass Quantity lookup that follows receives it in that state.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
            End If

            ' Each answer is copied only when its question exists; a question missing in both
            ' places leaves its answer string Nothing.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then
                QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            ' Unit Type lookup, identical in effect to the Unit Type pass of the classes above.
            Group4_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions.Item("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q5_UnitType_UnitType)
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Constructor order: store the window, then Door Panel fields, then Unit Type fields.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the window's series id and three Frame questions. Two are read as answer backend
    ''' names, while Custom Jamb Overall Width is read as a floating-point value.
    ''' </summary>
    Private Class WindowInfo_WNAE216
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_JambWidth As WeltaRia.Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As WeltaRia.Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question
        ''' <summary>
        ''' -1 marks "not read": it stays -1 when there is no window, or when Custom Jamb Overall
        ''' Width is found neither locally nor through the parent.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1

        ''' <summary>
        ''' Copies the window's series id. With no window, iSeriesID keeps its Integer default of 0.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions.Item("Other Jamb Extension Width")
                ' The field name ends in FreeNumeric, but the question is looked up by the plain
                ' name "Custom Jamb Overall Width".
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions.Item("Custom Jamb Overall Width")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQuestionGroup, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oQuestionGroup, Q3_Frame_OtherJambExtensionWidth)
                ' Same name pair as the local lookup, so a question found through the parent lands
                ' in the same field and is read the same way below.
                If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oQuestionGroup, Q4_Frame_CustomJambOverallWidthFreeNumeric)
            End If

            If Not Q2_Frame_JambWidth Is Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' This question contributes CurrentFloatValue rather than an answer name. Once the
            ' question is found, whatever CurrentFloatValue returns replaces the -1, so -1 alone
            ' shows only that the question was missing or there was no window.
            If Not Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 fill unrelated fields; both need oWindow set
        ''' beforehand.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the series id and four Frame questions (jamb width, sill type, interior jamb
    ''' extension application method, base jamb depth), each with the backend name of its current
    ''' answer.
    ''' </summary>
    Private Class WindowInfo_WNAE217
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_JambWidth As WeltaRia.Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_SillType As WeltaRia.Question
        Public QV3_Frame_SillTypeAnswer As String
        Public Q4_Frame_InteriorJambExtensionApplicationMethod As WeltaRia.Question
        Public QV4_Frame_InteriorJambExtensionApplicationMethodAnswer As String
        Public Q5_Frame_BaseJambDepth As WeltaRia.Question
        Public QV5_Frame_BaseJambDepthAnswer As String

        ''' <summary>
        ''' Copies the series id; iSeriesID stays 0 without a window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Looks up all four Frame questions in one group, then falls back to the parent for each
        ''' one still missing, then copies their answer names.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
                Q3_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
                Q4_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions.Item("Interior Jamb Extension Application Method")
                Q5_Frame_BaseJambDepth = Group1_Frame.Questions.Item("Base Jamb Depth")
            End If

            ' The four fallbacks are independent. For example, if only Sill Type was missing
            ' locally, only the Sill Type FindQuestion call runs, and the shared scratch group
            ' passes from call to call.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQuestionGroup, Q2_Frame_JambWidth)
                If Q3_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oQuestionGroup, Q3_Frame_SillType)
                If Q4_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", oQuestionGroup, Q4_Frame_InteriorJambExtensionApplicationMethod)
                If Q5_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oQuestionGroup, Q5_Frame_BaseJambDepth)
            End If

            If Not Q2_Frame_JambWidth Is Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_SillType Is Nothing Then
                QV3_Frame_SillTypeAnswer = Q3_Frame_SillType.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then
                QV4_Frame_InteriorJambExtensionApplicationMethodAnswer = Q4_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
            ' Base Jamb Depth is read as an answer name, not a number, so its field holds a string
            ' like the other three.
            If Not Q5_Frame_BaseJambDepth Is Nothing Then
                QV5_Frame_BaseJambDepthAnswer = Q5_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Series id first, then Frame questions; both steps need the window stored beforehand.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches only the Unit Type question of one window and the backend name of its answer.
    ''' </summary>
    Private Class WindowInfo_WNAE218
        Public oWindow As WeltaRia.AWindow
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_UnitType As WeltaRia.Question
        Public QV2_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If

            ' The parent is asked only when the window's own Unit Type group did not supply the
            ' question.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q2_UnitType_UnitType)
            End If

            ' The answer stays Nothing when neither the window nor its parent has the question.
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored before InitQuestions1, which exits on a Nothing window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches only the Door Glass Family question of the Door Panel group and its answer backend
    ''' name.
    ''' </summary>
    Private Class WindowInfo_WNAE219
        Public oWindow As WeltaRia.AWindow
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            ' Fallback through the parent runs only for a question the local group did not yield.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
            End If

            ' With no match anywhere, QV2_DoorPanel_DoorGlassFamilyAnswer stays Nothing.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the window's product type and two Parts questions whose values are read as strings,
    ''' not as answer names.
    ''' </summary>
    Private Class WindowInfo_WNAE220
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts at 0 and keeps that value when there is no window; otherwise InitOtherFields
        ''' overwrites it with the window's product type.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        Public Group1_Parts As WeltaRia.QuestionGroup
        Public Q2_Parts_PartCategoryFreeText As WeltaRia.Question
        Public QV2_Parts_PartCategoryStringValue As String
        Public Q3_Parts_PartNumberFreeText As WeltaRia.Question
        Public QV3_Parts_PartNumberStringValue As String

        ''' <summary>
        ''' Copies the product type; it does not depend on any question lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_Parts = oWindow.QuestionGroups.Item("Parts")
            If Not Group1_Parts Is Nothing Then
                ' The field names end in FreeText, but the lookups use the plain question names
                ' "Part Category" and "Part Number".
                Q2_Parts_PartCategoryFreeText = Group1_Parts.Questions.Item("Part Category")
                Q3_Parts_PartNumberFreeText = Group1_Parts.Questions.Item("Part Number")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Parts_PartCategoryFreeText Is Nothing Then oWindow.ParentWindow.FindQuestion("Parts", "Part Category", oQuestionGroup, Q2_Parts_PartCategoryFreeText)
                If Q3_Parts_PartNumberFreeText Is Nothing Then oWindow.ParentWindow.FindQuestion("Parts", "Part Number", oQuestionGroup, Q3_Parts_PartNumberFreeText)
            End If

            ' These questions expose their value through CurrentStringValue, so the fields hold
            ' each question's string value instead of an answer backend name.
            If Not Q2_Parts_PartCategoryFreeText Is Nothing Then
                QV2_Parts_PartCategoryStringValue = Q2_Parts_PartCategoryFreeText.CurrentStringValue
            End If
            If Not Q3_Parts_PartNumberFreeText Is Nothing Then
                QV3_Parts_PartNumberStringValue = Q3_Parts_PartNumberFreeText.CurrentStringValue
            End If
        End Sub

        ''' <summary>
        ''' The product type is set before the Parts questions are resolved; both steps return early
        ''' without a window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches two Unit Type questions and one Required Panels question, split over two Init
    ''' methods, one per group.
    ''' </summary>
    Private Class WindowInfo_WNAE203
        Public oWindow As WeltaRia.AWindow
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_UnitType As WeltaRia.Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As WeltaRia.Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        Public Group4_RequiredPanels As WeltaRia.QuestionGroup
        Public Q5_RequiredPanels_CenterLeftPanelExteriorRow As WeltaRia.Question
        Public QV5_RequiredPanels_CenterLeftPanelExteriorRowAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                ' The question name contains two spaces before the parenthesis; the parent lookup
                ' below uses the same literal, and both must match the question's name exactly.
                Q3_UnitType_ShowAdditionalOptionsInternalOnly = Group1_UnitType.Questions.Item("Show Additional Options  (Internal Only)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q2_UnitType_UnitType)
                ' Runs only when the local Unit Type group did not yield this question.
                If Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQuestionGroup, Q3_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
            ' The answer copy is skipped when the question was found neither locally nor through
            ' the parent, leaving the field Nothing.
            If Not Q3_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q3_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves Center Left Panel (Exterior Row) from the Required Panels group. It follows the
        ''' same three steps and does not depend on anything InitQuestions1 sets.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub

            Group4_RequiredPanels = oWindow.QuestionGroups.Item("Required Panels")
            If Not Group4_RequiredPanels Is Nothing Then
                Q5_RequiredPanels_CenterLeftPanelExteriorRow = Group4_RequiredPanels.Questions.Item("Center Left Panel (Exterior Row)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As WeltaRia.QuestionGroup = Nothing
                ' The scratch group here is a fresh local, separate from the one used in
                ' InitQuestions1.
                If Q5_RequiredPanels_CenterLeftPanelExteriorRow Is Nothing Then oWindow.ParentWindow.FindQuestion("Required Panels", "Center Left Panel (Exterior Row)", oQuestionGroup, Q5_RequiredPanels_CenterLeftPanelExteriorRow)
            End If

            ' Stores the backend name of the panel answer, or leaves Nothing when the question is
            ' absent everywhere.
            If Not Q5_RequiredPanels_CenterLeftPanelExteriorRow Is Nothing Then
                QV5_RequiredPanels_CenterLeftPanelExteriorRowAnswer = Q5_RequiredPanels_CenterLeftPanelExteriorRow.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is assigned first, then the Unit Type group is resolved, then Required
        ''' Panels.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE202
        ''' <summary>
        ''' Window whose questions and product type this class reads; the Init methods do nothing
        ''' while it is Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_UnitType As WeltaRia.Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_ShowAdditionalOptionsInternalOnly As WeltaRia.Question
        Public QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        ''' <summary>
        ''' Q6 and Q7 belong to the Unit Type group even though their numbers come after the
        ''' Required Panels entries Group4 and Q5.
        ''' </summary>
        Public Q6_UnitType_Assembly As WeltaRia.Question
        Public QV6_UnitType_AssemblyAnswer As String
        Public Q7_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV7_UnitType_OperatingPanelExteriorViewAnswer As String
        ''' <summary>
        ''' Second group of this class, holding the Center Panel (Exterior Row) question.
        ''' </summary>
        Public Group4_RequiredPanels As WeltaRia.QuestionGroup
        Public Q5_RequiredPanels_CenterPanelExteriorRow As WeltaRia.Question
        Public QV5_RequiredPanels_CenterPanelExteriorRowAnswer As String

        ''' <summary>
        ''' Copies the window's product type into iPType; without a window, iPType is left
        ''' unchanged.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub

            iPType = oWindow.ProductType
        End Sub
    End Class
End Class
