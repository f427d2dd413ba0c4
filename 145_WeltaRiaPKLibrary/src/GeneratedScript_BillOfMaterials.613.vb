' Caches, for one window, the question groups, questions and current backend answer names that the
' bill-of-materials script reads, with one nested class per window code. The constructors store
' the window and then run the InitQuestions steps. Each step looks a group up on the window by
' display name, pulls its questions, searches the parent window for any question still Nothing,
' and then copies each found question's CurrentAnswerBackendName into a string field. Most classes
' pair a Door Panel group (Door Glass Family, Glass Quantity) with Unit Type, while WNAE221 and
' WNAE222 pair one Frame question with Unit Type. A field left Nothing means neither window
' produced it, so readers must check before use.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.PKLibrary.Functions
Imports WeltaRia.PKLibrary.VBTools
Imports WeltaRia.PKLibrary.PKLibraryTypes
Imports WeltaRia
Imports PK.Geometry.Validation
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAE250
        ''' <summary>
        ''' Fills the Door Panel fields in three stages: a direct lookup in this window's own group,
        ''' a parent-window search only for questions still Nothing, then answer capture. It leaves
        ''' every field Nothing and returns at once when no window is set.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Scratch argument for FindQuestion only. It is never copied into Group1_DoorPanel, so
            ' a group reached through the parent is not kept.
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            ' The check below treats a Nothing result as an absent group and skips both direct
            ' question lookups, which leaves the parent search to supply them.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' The parent search is a fallback, so a question already found on this window is never
            ' replaced by the parent's. Example: if this window's Door Panel has Door Glass Family
            ' but not Glass Quantity, only Glass Quantity is searched on the parent.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, Q3_DoorPanel_GlassQuantity)
            End If
            ' Copies the selected answer's backend name once. The string is not refreshed if the
            ' answer changes later, and it stays Nothing, not empty, when no question was found.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Runs the same three-stage lookup for Unit Type. It touches only the Unit Type fields, so
        ''' its result does not depend on InitQuestions1 having run first.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' FindQuestion takes the group name and the question name as separate arguments,
                ' so the two identical "Unit Type" strings play different roles here.
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q5_UnitType_UnitType)
            End If
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The window must be assigned before the Init calls, because both return immediately when
        ''' it is Nothing. Passing Nothing therefore yields an object whose fields all stay Nothing.
        ''' Answers are read here only, so seeing later answer changes takes a new instance.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Door Panel and Unit Type lookups for window code WNAE239. Its steps match those of WNAE250
    ''' line for line.
    ''' </summary>
    Private Class WindowInfo_WNAE239
        ''' <summary>
        ''' This field is public and can be reassigned, but the question fields are filled only by
        ''' the constructor. Replacing the window afterwards leaves them describing the old one.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Nothing unless Door Glass Family was found on this window or its parent and
        ''' InitQuestions1 reached the capture step.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Local to this call. Each FindQuestion below receives the same variable, so after the
            ' second call it reflects only the latest search.
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' Without a parent window, a question missing from this window's group simply stays
            ' Nothing, and no error is raised here.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, Q3_DoorPanel_GlassQuantity)
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Fills the Unit Type group, question and answer fields. Those fields are disjoint from
        ''' the Door Panel ones, so the constructor's call order does not matter for the results.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q5_UnitType_UnitType)
            End If
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Builds the cache eagerly. Every lookup and answer read happens during construction, none
        ''' later.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window code WNAE240, with the same Door Panel and Unit Type lookups as the classes around
    ''' it.
    ''' </summary>
    Private Class WindowInfo_WNAE240
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        ''' <summary>
        ''' Holds only the group found directly on this window. A Unit Type question supplied by the
        ''' parent leaves this field Nothing while Q5 is set.
        ''' </summary>
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' The parent is consulted per question. If both Door Panel questions were found
            ' locally, no FindQuestion call is made at all.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, Q3_DoorPanel_GlassQuantity)
            End If
            ' The answer field is written only inside this guard, so a question that exists but
            ' has no current answer still yields whatever CurrentAnswerBackendName returns.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q5_UnitType_UnitType)
            End If
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window code WNAE241. Its fields and steps are the same as WNAE240's.
    ''' </summary>
    Private Class WindowInfo_WNAE241
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            ' Both questions come from the same group object, so a missing group makes both fall
            ' through to the parent search together.
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' FindQuestion is called with the literal group name rather than Group1_DoorPanel, so
            ' it still runs when this window has no Door Panel group at all.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, Q3_DoorPanel_GlassQuantity)
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q5_UnitType_UnitType)
            End If
            ' Unit Type answer capture. The string remains Nothing if neither this window nor its
            ' parent produced the question.
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window code WNAE242, carrying the Door Panel and Unit Type lookups.
    ''' </summary>
    Private Class WindowInfo_WNAE242
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Each Init step declares its own scratch group, so nothing found in one step leaks
            ' into the other.
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, Q3_DoorPanel_GlassQuantity)
            End If
            ' Guarded separately from Glass Quantity below, so one question can have an answer
            ' string while the other stays Nothing.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q5_UnitType_UnitType)
            End If
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The constructor parameter shadows the field of the same name. The Me qualifier is what
        ''' writes the field, and without it the Init steps would see Nothing and exit.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window code WNAE243, with the same two-step lookup as its sibling classes.
    ''' </summary>
    Private Class WindowInfo_WNAE243
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            Dim oQGroup As QuestionGroup = Nothing
            ' This early exit covers construction with Nothing as well as any direct call made
            ' before the field is set.
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, Q3_DoorPanel_GlassQuantity)
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            ' The group and the question inside it are both named "Unit Type". The first string
            ' selects the group, the second selects the question within it.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q5_UnitType_UnitType)
            End If
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Runs the Door Panel step, then the Unit Type step, and returns only after both have
        ''' finished.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window code WNAE244, with the same Door Panel and Unit Type caching.
    ''' </summary>
    Private Class WindowInfo_WNAE244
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
        ''' Resolves Door Glass Family and Glass Quantity from the Door Panel group, falling back to
        ''' the parent window per question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' When this window has no parent, the local lookup is the only source for these
            ' questions.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, Q3_DoorPanel_GlassQuantity)
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q5_UnitType_UnitType)
            End If
            ' Takes the answer snapshot for Unit Type. Later edits to that question do not reach
            ' this string.
            If Not Q5_UnitType_UnitType Is Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' With no window, the constructor completes without error and leaves every cached field
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window code WNAE221, which caches the Frame group's Brickmould Installation question plus
    ''' Unit Type. Its group and question numbering therefore differs from the Door Panel classes.
    ''' </summary>
    Private Class WindowInfo_WNAE221
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        ''' <summary>
        ''' Nothing when neither this window's Frame group nor the parent's search produced
        ''' Brickmould Installation.
        ''' </summary>
        Public Q2_Frame_BrickmouldInstallation As Question
        Public QV2_Frame_BrickmouldInstallationAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            ' Only one question is read from Frame here, so a Frame group lacking it leads
            ' straight to the parent search.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_BrickmouldInstallation = Group1_Frame.Questions("Brickmould Installation")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' The parent search repeats the group name "Frame" literally, so it does not
                ' depend on Group1_Frame having been found.
                If Q2_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", oQGroup, Q2_Frame_BrickmouldInstallation)
            End If
            ' Stores the backend answer name for Brickmould Installation, which is read once at
            ' construction time.
            If Not Q2_Frame_BrickmouldInstallation Is Nothing Then QV2_Frame_BrickmouldInstallationAnswer = Q2_Frame_BrickmouldInstallation.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Unit Type lookup for this class, writing Group3, Q4 and QV4 instead of the Group4/Q5/QV5
        ''' fields used by the Door Panel classes.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q4_UnitType_UnitType)
            End If
            If Not Q4_UnitType_UnitType Is Nothing Then QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Brickmould Installation is resolved first, then Unit Type. The two steps share no
        ''' fields.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Window code WNAE222, which caches one Frame question, Interior PVC "J" Trim 3/4", together
    ''' with Unit Type.
    ''' </summary>
    Private Class WindowInfo_WNAE222
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        ''' <summary>
        ''' Nothing until the question is found either on this window's Frame group or through the
        ''' parent window.
        ''' </summary>
        Public Q2_Frame_InteriorPVCJTrim34 As Question
        Public QV2_Frame_InteriorPVCJTrim34Answer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                ' Inside a VB string a doubled quote stands for one quote character, so the name
                ' looked up is Interior PVC "J" Trim 3/4" with the inch mark at the end.
                Q2_Frame_InteriorPVCJTrim34 = Group1_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' Uses the same escaped name as the direct lookup. Changing either literal alone
                ' would let the two searches look for different questions.
                If Q2_Frame_InteriorPVCJTrim34 Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", oQGroup, Q2_Frame_InteriorPVCJTrim34)
            End If
            If Not Q2_Frame_InteriorPVCJTrim34 Is Nothing Then QV2_Frame_InteriorPVCJTrim34Answer = Q2_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQGroup, Q4_UnitType_UnitType)
            End If
            ' Records the Unit Type backend answer, leaving it Nothing when no question was
            ' resolved.
            If Not Q4_UnitType_UnitType Is Nothing Then QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Stores the window, then resolves the Frame trim question before Unit Type.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAE235
        ''' <summary>
        ''' Every lookup in this class goes through this window and its ParentWindow, so it must be
        ''' set before any Init step runs.
        ''' </summary>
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
        ''' Caches Door Glass Family and Glass Quantity for WNAE235, using the same
        ''' local-then-parent order as the other classes.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            Dim oQGroup As QuestionGroup = Nothing
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' Reached only for questions still Nothing after the local lookup, so a locally
                ' found question is kept even if the parent has one too.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_GlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQGroup, Q3_DoorPanel_GlassQuantity)
            End If
            ' Writes the answer strings last, after both lookup stages, so each one reflects
            ' whichever source finally supplied its question.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
    End Class
End Class
