' Builds small holder objects that each take a WeltaRia.AWindow, resolve named question groups and
' questions in it, and cache the current answers as strings. A holder's constructor first stores
' the window, then may record the window's product type through InitOtherFields, and then runs its
' InitQuestions methods in order. Each InitQuestions method looks a question up in the window's
' own group first. Only when that leaves the question Nothing and a parent window exists does it
' ask the parent window to find the question by group name and question name. Answers are read
' once, during construction, so the cached strings are a snapshot and do not follow later changes
' in the window.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia
Imports WeltaRia.PKLibrary.ProjectSpecificMethods

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window WNAIV986"
    Partial Private Class WindowInfo_WNAIV986
#Region " Fields "
#End Region

#Region " Group 3: Unit Type "
#Region " Question 4: Unit Type "
#End Region
#Region " Question 5: Liquidation "
#End Region
#End Region
#Region " Group 6: Parts "
#Region " Question 7: Part Number "
#End Region
#End Region
        ''' <summary>
        ''' Resolves the Unit Type group's two questions and caches their backend answer names. When
        ''' oWindow is Nothing the method leaves every field it touches at its default, so readers
        ''' of these fields must tolerate Nothing questions and Nothing answer strings.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            ' This guard is needed because the parent check below dereferences oWindow and would
            ' throw a NullReferenceException without it.
            If oWindow Is Nothing Then Exit Sub
            ' The group lookup may yield Nothing, and the next check handles that case; the
            ' question fields then stay Nothing until the parent fallback tries them.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                ' Questions are looked up by their display names inside the group, so renaming a
                ' question in the window breaks the local lookup and leaves only the parent
                ' search.
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
                Q5_UnitType_Liquidation = Group3_UnitType.Questions("Liquidation")
            End If
            ' The parent search runs only for questions that are still unresolved, so a question
            ' found in this window always wins over one with the same names in the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One local variable receives the group argument of both FindQuestion calls below
                ' and is not reset between them; the group found in the parent is never stored in
                ' Group3_UnitType.
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    ' Searches the parent window by group name, then question name; the question
                    ' field itself is the last argument, and the null checks below read whatever
                    ' it holds after the call.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", parentFoundGroup, Q4_UnitType_UnitType)
                End If
                ' This check is independent of the previous one, so Liquidation can come from the
                ' parent even when Unit Type was found locally, or the other way round.
                If Q5_UnitType_Liquidation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Liquidation", parentFoundGroup, Q5_UnitType_Liquidation)
                End If
            End If
            ' An answer is copied only for a resolved question; an unresolved one leaves its
            ' answer string Nothing, which VB's = operator treats as equal to an empty string, but
            ' calling a string method on it would throw.
            If Q4_UnitType_UnitType IsNot Nothing Then
                ' The backend name of the chosen answer is stored, not its display text, so rules
                ' that compare this field must use backend identifiers.
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Q5_UnitType_Liquidation IsNot Nothing Then
                QV5_UnitType_LiquidationAnswer = Q5_UnitType_Liquidation.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Follows the same local-then-parent lookup for the Parts group. Part Number is a
        ''' free-text question, so the text typed into it is cached instead of a backend answer
        ''' name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub
            Group6_Parts = oWindow.QuestionGroups("Parts")
            If Group6_Parts IsNot Nothing Then
                ' If the Parts group exists in the window but has no Part Number question, the
                ' parent search below still gets a chance to find one.
                Q7_Parts_PartNumberFreeText = Group6_Parts.Questions("Part Number")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' Holds the group returned by the parent search; it is local, so Group6_Parts
                ' stays Nothing when the question comes from the parent.
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q7_Parts_PartNumberFreeText Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Parts", "Part Number", parentFoundGroup, Q7_Parts_PartNumberFreeText)
                End If
            End If
            ' When no Part Number question is found anywhere, QV7_Parts_PartNumberStringValue
            ' keeps its default Nothing rather than an empty string.
            If Q7_Parts_PartNumberFreeText IsNot Nothing Then
                ' CurrentStringValue is read instead of CurrentAnswerBackendName because a
                ' free-text question holds typed text, not a chosen answer.
                QV7_Parts_PartNumberStringValue = Q7_Parts_PartNumberFreeText.CurrentStringValue
            End If

        End Sub

        ''' <summary>
        ''' oWindow must be assigned first, because every Init method exits at once when it is
        ''' Nothing. InitQuestions2 and InitQuestions3 fill separate groups and fields, so their
        ''' relative order does not change their results.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
#End Region
#Region "Window WNAIV233"
    ''' <summary>
    ''' Caches the three Door Panel questions and the three Sidelite Panel questions of its window,
    ''' each with its backend answer; it keeps no product type field.
    ''' </summary>
    Private Class WindowInfo_WNAIV233
        ''' <summary>
        ''' The window every lookup starts from; when it is Nothing, each Init method does nothing
        ''' and all fields keep their defaults.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow

#Region " Group 1: Door Panel "
        ''' <summary>
        ''' Stays Nothing both when the window has no Door Panel group and when the questions are
        ''' found through the parent, because the parent's group goes only into a local variable.
        ''' </summary>
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
#Region " Question 2: Door Glass Family "
        ''' <summary>
        ''' May hold a question from this window or from its parent window; callers cannot tell
        ''' which from this field.
        ''' </summary>
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        ''' <summary>
        ''' The backend answer name copied at construction; it does not change when the user later
        ''' picks a different answer.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
#End Region
#Region " Question 3: Steel Slab Style "
        Public Q3_DoorPanel_SteelSlabStyle As WeltaRia.Question
        Public QV3_DoorPanel_SteelSlabStyleAnswer As String
#End Region
#Region " Question 4: Executive Panel "
        Public Q4_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV4_DoorPanel_ExecutivePanelAnswer As String
#End Region
#End Region

#Region " Group 5: Sidelite Panel "
        ''' <summary>
        ''' Resolved independently of the Door Panel group, so one group can be present locally
        ''' while the other's questions come from the parent.
        ''' </summary>
        Public Group5_SidelitePanel As WeltaRia.QuestionGroup
#Region " Question 6: Sidelite Glass Family "
        Public Q6_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        Public QV6_SidelitePanel_SideliteGlassFamilyAnswer As String
#End Region
#Region " Question 7: Steel Sidelite Style "
        Public Q7_SidelitePanel_SteelSideliteStyle As WeltaRia.Question
        Public QV7_SidelitePanel_SteelSideliteStyleAnswer As String
#End Region
#Region " Question 8: Sidelite Executive Panel "
        Public Q8_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV8_SidelitePanel_SideliteExecutivePanelAnswer As String
#End Region
#End Region

        ''' <summary>
        ''' Example: if this window's Door Panel group holds only Door Glass Family, that question
        ''' is taken locally, while Steel Slab Style and Executive Panel are searched for in the
        ''' parent window; any still missing after that leave their answer strings Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' No group found here leaves all three question fields Nothing, which sends every one
            ' of them to the parent search.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
                Q4_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            ' The parent search is skipped entirely for a top-level window, so questions missing
            ' locally stay unresolved.
            If oWindow.ParentWindow IsNot Nothing Then
                ' This variable is shared by all three FindQuestion calls below and never reset
                ' between them.
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", parentFoundGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", parentFoundGroup, Q3_DoorPanel_SteelSlabStyle)
                End If
                If Q4_DoorPanel_ExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", parentFoundGroup, Q4_DoorPanel_ExecutivePanel)
                End If
            End If
            ' Each answer is guarded separately, so one unresolved question does not stop the
            ' others from being cached.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV3_DoorPanel_SteelSlabStyleAnswer = Q3_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            If Q4_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV4_DoorPanel_ExecutivePanelAnswer = Q4_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Mirrors InitQuestions1 for the Sidelite Panel group, with the same local-first rule and
        ''' the same parent search.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group5_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group5_SidelitePanel IsNot Nothing Then
                Q6_SidelitePanel_SideliteGlassFamily = Group5_SidelitePanel.Questions("Sidelite Glass Family")
                Q7_SidelitePanel_SteelSideliteStyle = Group5_SidelitePanel.Questions("Steel Sidelite Style")
                Q8_SidelitePanel_SideliteExecutivePanel = Group5_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            ' For a window without a parent, any Sidelite question missing locally remains
            ' Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", parentFoundGroup, Q6_SidelitePanel_SideliteGlassFamily)
                End If
                If Q7_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", parentFoundGroup, Q7_SidelitePanel_SteelSideliteStyle)
                End If
                If Q8_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", parentFoundGroup, Q8_SidelitePanel_SideliteExecutivePanel)
                End If
            End If
            ' The answer strings are read only after both lookup stages, so a question found
            ' through the parent still gets its answer cached.
            If Q6_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                QV6_SidelitePanel_SideliteGlassFamilyAnswer = Q6_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If Q7_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV7_SidelitePanel_SteelSideliteStyleAnswer = Q7_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV8_SidelitePanel_SideliteExecutivePanelAnswer = Q8_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only the two question Init methods run here; there is no product type to record for this
        ''' window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region

#Region "Window WNAIV603"
    ''' <summary>
    ''' Caches the Executive Panel question of Door Panel and the Sidelite Executive Panel question
    ''' of Sidelite Panel, together with the window's product type.
    ''' </summary>
    Private Class WindowInfo_WNAIV603
        Public oWindow As WeltaRia.AWindow

#Region " Fields "
        ''' <summary>
        ''' Initialising with Nothing gives the type's default value; the field keeps that value
        ''' when the window is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
#End Region

#Region " Group 1: Door Panel "
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
#Region " Question 2: Executive Panel "
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
#End Region
#End Region

#Region " Group 3: Sidelite Panel "
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
#Region " Question 4: Sidelite Executive Panel "
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
#End Region
#End Region
        ''' <summary>
        ''' Copies the product type once; a later change of product type on the window is not seen
        ''' by this holder.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            ' The guard keeps a holder built with a Nothing window from throwing on the property
            ' access below.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Looks Executive Panel up in Door Panel, falls back to the parent window only when it is
        ''' still Nothing, and then caches its backend answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            ' The group and question names passed to the parent must match the local lookup's
            ' names exactly for the fallback to find the same question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", parentFoundGroup, Q2_DoorPanel_ExecutivePanel)
                End If
            End If
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Same steps for Sidelite Executive Panel in the Sidelite Panel group; it does not depend
        ''' on anything InitQuestions1 sets.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", parentFoundGroup, Q4_SidelitePanel_SideliteExecutivePanel)
                End If
            End If
            ' The answer field stays Nothing when neither this window nor its parent yields the
            ' question.
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The product type is recorded before the questions are resolved, but no question lookup
        ''' reads it, so the order among the three Init calls does not affect their results.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region

#Region "Window WNAIV238"
    ''' <summary>
    ''' Caches the same two panel questions and product type with the same lookup rules, for its own
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNAIV238
        Public oWindow As WeltaRia.AWindow

#Region " Fields "
        ''' <summary>
        ''' Holds the default value until InitOtherFields runs with a non-Nothing window.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
#End Region

#Region " Group 1: Door Panel "
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
#Region " Question 2: Executive Panel "
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
#End Region
#End Region

#Region " Group 3: Sidelite Panel "
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
#Region " Question 4: Sidelite Executive Panel "
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
#End Region
#End Region
        ''' <summary>
        ''' Reads ProductType once, during construction.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves Door Panel's Executive Panel locally first and only then in the parent window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            ' Without a parent window, an Executive Panel question missing locally leaves both its
            ' question field and its answer field Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", parentFoundGroup, Q2_DoorPanel_ExecutivePanel)
                End If
            End If
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves Sidelite Executive Panel with the same local-first rule.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", parentFoundGroup, Q4_SidelitePanel_SideliteExecutivePanel)
                End If
            End If
            ' The backend answer is read only when the question was resolved by either route.
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Each Init method re-checks oWindow itself, so a Nothing window yields a holder whose
        ''' fields all keep their defaults instead of an exception.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region "Window WNAIV604"
    ''' <summary>
    ''' Same two panel questions and product type, resolved with the same local-first, parent-second
    ''' rule.
    ''' </summary>
    Private Class WindowInfo_WNAIV604
        Public oWindow As WeltaRia.AWindow

#Region " Fields "
        ''' <summary>
        ''' Default value until InitOtherFields copies the window's product type.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
#End Region

#Region " Group 1: Door Panel "
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
#Region " Question 2: Executive Panel "
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
#End Region
#End Region

#Region " Group 3: Sidelite Panel "
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
#Region " Question 4: Sidelite Executive Panel "
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
#End Region
#End Region
        ''' <summary>
        ''' The product type copied here is a snapshot taken at construction.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' A Door Panel group found here but lacking Executive Panel still lets the parent search
        ''' run.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' Receives the group found in the parent; it is local, so Group1_DoorPanel is not
                ' updated from it.
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", parentFoundGroup, Q2_DoorPanel_ExecutivePanel)
                End If
            End If
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Sidelite lookup with the same rules; its result is independent of the Door Panel lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", parentFoundGroup, Q4_SidelitePanel_SideliteExecutivePanel)
                End If
            End If
            ' Stores the backend name of the sidelite answer, or leaves Nothing when no question
            ' was found.
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Window first, then product type, then the two question lookups.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region

#Region "Window WNAIV593"
    ''' <summary>
    ''' Caches the same two panel questions and product type, with the same lookup rules, for its
    ''' own window.
    ''' </summary>
    Private Class WindowInfo_WNAIV593
        Public oWindow As WeltaRia.AWindow

#Region " Fields "
        ''' <summary>
        ''' Keeps its default value when the holder is built with a Nothing window.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
#End Region

#Region " Group 1: Door Panel "
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
#Region " Question 2: Executive Panel "
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
#End Region
#End Region

#Region " Group 3: Sidelite Panel "
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
#Region " Question 4: Sidelite Executive Panel "
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
#End Region
#End Region
        ''' <summary>
        ''' Reads the product type from the window once.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Executive Panel comes from this window's Door Panel group when present, otherwise from
        ''' the parent window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", parentFoundGroup, Q2_DoorPanel_ExecutivePanel)
                End If
            End If
            ' An unresolved question leaves this answer Nothing rather than an empty string.
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Sidelite Executive Panel follows the same two-stage lookup.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            ' No parent window means no second chance for a question missing locally.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", parentFoundGroup, Q4_SidelitePanel_SideliteExecutivePanel)
                End If
            End If
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Each Init method checks oWindow on its own, so the sequence stays valid even with a
        ''' Nothing window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region

#Region "Window WNAIV605"
    ''' <summary>
    ''' Caches the same two panel questions and product type, resolved with the same local-first
    ''' rule.
    ''' </summary>
    Private Class WindowInfo_WNAIV605
        Public oWindow As WeltaRia.AWindow

#Region " Fields "
        ''' <summary>
        ''' Default value until InitOtherFields runs against a real window.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
#End Region

#Region " Group 1: Door Panel "
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
#Region " Question 2: Executive Panel "
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
#End Region
#End Region

#Region " Group 3: Sidelite Panel "
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
#Region " Question 4: Sidelite Executive Panel "
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
#End Region
#End Region
        ''' <summary>
        ''' Copies the product type once, during construction.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Prefers the local Door Panel group and consults the parent window only for a missing
        ''' question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", parentFoundGroup, Q2_DoorPanel_ExecutivePanel)
                End If
            End If
            ' The backend answer name is cached only for a resolved question.
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Same pattern for the Sidelite Panel group.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            ' The parent search is skipped for a window without a parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", parentFoundGroup, Q4_SidelitePanel_SideliteExecutivePanel)
                End If
            End If
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored before the Init methods, which all depend on it.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region

#Region "Window WNAIV594"
    ''' <summary>
    ''' Caches the same two panel questions and product type, with the same lookup rules.
    ''' </summary>
    Private Class WindowInfo_WNAIV594
        Public oWindow As WeltaRia.AWindow

#Region " Fields "
        ''' <summary>
        ''' Keeps its default value when the window is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
#End Region

#Region " Group 1: Door Panel "
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
#Region " Question 2: Executive Panel "
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
#End Region
#End Region

#Region " Group 3: Sidelite Panel "
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
#Region " Question 4: Sidelite Executive Panel "
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
#End Region
#End Region
        ''' <summary>
        ''' Reads the window's product type once.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves Door Panel's Executive Panel, trying this window first and the parent second.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", parentFoundGroup, Q2_DoorPanel_ExecutivePanel)
                End If
            End If
            ' The answer is left Nothing when the question could not be found.
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Resolves Sidelite Executive Panel in the same two stages.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", parentFoundGroup, Q4_SidelitePanel_SideliteExecutivePanel)
                End If
            End If
            ' The backend answer is cached only once a question exists.
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs the product type step before the two question lookups, as the other holders do.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

#End Region

#Region "Window WNAIV606"
    Private Partial Class WindowInfo_WNAIV606
        ''' <summary>
        ''' The window all of this holder's lookups start from; each Init method is a no-op while it
        ''' is Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow

#Region " Fields "
        ''' <summary>
        ''' This field has no initializer, so it holds the type's default value until
        ''' InitOtherFields assigns it.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes
#End Region

#Region " Group 1: Door Panel "
        ''' <summary>
        ''' Stays Nothing when the Executive Panel question is resolved through the parent window.
        ''' </summary>
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
#Region " Question 2: Executive Panel "
        ''' <summary>
        ''' Set by the local group lookup or by the parent search, whichever succeeds first.
        ''' </summary>
        Public Q2_DoorPanel_ExecutivePanel As WeltaRia.Question
        Public QV2_DoorPanel_ExecutivePanelAnswer As String
#End Region
#End Region

#Region " Group 3: Sidelite Panel "
        ''' <summary>
        ''' Resolved separately from the Door Panel group, so the two groups can come from different
        ''' windows.
        ''' </summary>
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
#Region " Question 4: Sidelite Executive Panel "
        Public Q4_SidelitePanel_SideliteExecutivePanel As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteExecutivePanelAnswer As String
#End Region
#End Region
        ''' <summary>
        ''' Must run after oWindow is assigned, or the guard leaves iPType at its default.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Local lookup first; the parent search runs only for a question that is still Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_ExecutivePanel = Group1_DoorPanel.Questions("Executive Panel")
            End If
            ' Without a parent window, a question missing locally stays unresolved.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_ExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Executive Panel", parentFoundGroup, Q2_DoorPanel_ExecutivePanel)
                End If
            End If
            ' The cached backend answer is a snapshot taken when this method runs.
            If Q2_DoorPanel_ExecutivePanel IsNot Nothing Then
                QV2_DoorPanel_ExecutivePanelAnswer = Q2_DoorPanel_ExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The same two-stage lookup for Sidelite Executive Panel.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteExecutivePanel = Group3_SidelitePanel.Questions("Sidelite Executive Panel")
            End If
            ' The group and question names passed to the parent must match exactly for the
            ' fallback to succeed.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentFoundGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteExecutivePanel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Executive Panel", parentFoundGroup, Q4_SidelitePanel_SideliteExecutivePanel)
                End If
            End If
            ' The answer stays Nothing when neither window yields the question.
            If Q4_SidelitePanel_SideliteExecutivePanel IsNot Nothing Then
                QV4_SidelitePanel_SideliteExecutivePanelAnswer = Q4_SidelitePanel_SideliteExecutivePanel.CurrentAnswerBackendName
            End If
        End Sub

    End Class

#End Region


End Class
