' Builds small holder classes, each binding one AWindow to a few sidelite-glass and unit-type
' questions and capturing their current backend answer names as strings. Each constructor stores
' the window and then runs its InitQuestions routines. Those routines first look up each question
' by group and question name on the window itself, and only if that fails, through the parent
' window's FindQuestion. The questions, groups and captured answer strings are public fields for
' the enclosing bill-of-materials script to read. Nothing is refreshed after construction, so the
' strings reflect the answers at the moment the holder was built.
Imports System
Imports ZALDETIA.ComponentLibrary.ADSPK.GenericDoor
Imports ZALDETIA.ComponentLibrary.ADSPK.Caming
Imports ZALDETIA.ComponentLibrary.ADSPK.Curtainwall
Imports ZALDETIA.ComponentLibrary.ADSPK.ProvisionalItems
Imports ZALDETIA.ComponentLibrary.ADSPK.Window
Imports ZALDETIA.ComponentLibrary.ADSPK.Storefront
Imports ZALDETIA.ComponentLibrary.ADSPK.MiScellaneous
Imports ZALDETIA.ComponentLibrary.ADSPK.Skylight
Imports ZALDETIA.ComponentLibrary.GlobalConstants
Imports ZALDETIA.Interface
Imports ZALDETIA.ComponentLibrary.ADSPK.Hardware
Imports ZALDETIA.ComponentLibrary.ADSPK.Insect
Imports ZALDETIA.ComponentLibrary.ADSPK.ComboInsect

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE278

        'Question Group

        ' Question 
        'Answer Variable 

        ' Question 
        'Answer Variable 

        'Question Group

        ' Question 
        'Answer Variable 

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' A holder built with a Nothing window keeps every group, question and answer field at
            ' its default Nothing, because both InitQuestions routines stop here.
            If oWindow Is Nothing Then Exit Sub

            ' The group is fetched by its display name and stored even when the result is Nothing.
            ' The check below handles that case, so a missing group sends both questions to the
            ' parent fallback.
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                ' In this holder the Q2 slot holds Quantity and Q3 holds Family, while the later
                ' sidelite-only holders put Family in Q2. Code reading these fields must go by the
                ' full field name, not the number.
                Q2_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
                ' Both questions come from the same group object. A group that has only one of
                ' them leaves the other slot Nothing for the parent search.
                Q3_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            ' The parent window is consulted only for slots still Nothing after the local lookup,
            ' so a question found on the window itself always takes precedence.
            If oWindow.ParentWindow IsNot Nothing Then
                ' This local takes the group argument of FindQuestion and is then dropped. A
                ' question found through the parent therefore never fills Group1_SidelitePanel,
                ' which stays Nothing in that case.
                Dim noGroup As QuestionGroup = Nothing
                ' The return value is ignored. The question slot is passed as the last argument,
                ' and the guarded reads below see a result only if FindQuestion filled it.
                If Q2_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q2_SidelitePanel_SideliteGlassQuantity)
                ' Each slot is searched on its own, so this runs whether or not the Quantity
                ' search just succeeded.
                If Q3_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q3_SidelitePanel_SideliteGlassFamily)
            End If

            ' The backend name is read once, so a later change to the answer is not seen until a
            ' new holder is built. If neither window had the question, the answer field keeps
            ' Nothing, and callers must handle Nothing as well as real answer names.
            If Q2_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassQuantityAnswer = Q2_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            ' For example, if the window's own group has Family but not Quantity, Q3 comes from
            ' the window, Q2 comes from the parent, and both answer strings are filled here.
            If Q3_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassFamilyAnswer = Q3_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Uses the same lookup pattern for the single Unit Type question. It touches none of the
        ''' sidelite fields, so calling it before or after InitQuestions1 gives the same results.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' A window whose group exists but lacks the question also reaches the parent fallback,
            ' since only the question slot is tested there.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            ' Without a parent window, the Unit Type slot stays Nothing whenever the local lookup
            ' missed it.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", noGroup, Q5_UnitType_UnitType)
            End If

            ' For example, if the window lacks the group but its parent has the question, Q5 is
            ' filled by the parent lookup, Group4_UnitType stays Nothing, and this line still
            ' captures the answer.
            If Q5_UnitType_UnitType IsNot Nothing Then Me.QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The window must be assigned before the InitQuestions calls, because each returns at once
        ''' while oWindow is Nothing. Swapping these lines would leave every field empty.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Fills the sidelite fields; the next call fills the unit type fields.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields and lookups as the holder above but is a separate type, so a change to a
    ''' group or question name has to be repeated in each holder.
    ''' </summary>
    Private Class WindowInfo_WNAE277

        ''' <summary>
        ''' This is the window the lookups run against. It is set once by the constructor and read
        ''' by both InitQuestions routines.
        ''' </summary>
        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassQuantityAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassFamilyAnswer As String

        'Question Group
        Public Group4_UnitType As QuestionGroup

        ' Question 
        Public Q5_UnitType_UnitType As Question
        'Answer Variable 
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Looks up each sidelite question locally, falls back to the parent for each slot still
        ''' Nothing, then reads the answers once.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Only this holder's own window is searched for the group; the parent is consulted
            ' just for the questions, never for this field.
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
                Q3_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                ' If the parent lookup also finds nothing, the slot stays Nothing, the guarded
                ' read below skips it, and the answer field keeps Nothing.
                If Q2_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q2_SidelitePanel_SideliteGlassQuantity)
                If Q3_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q3_SidelitePanel_SideliteGlassFamily)
            End If

            If Q2_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassQuantityAnswer = Q2_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            If Q3_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassFamilyAnswer = Q3_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Called by the constructor after InitQuestions1 but reads none of that routine's fields.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", noGroup, Q5_UnitType_UnitType)
            End If

            ' The answer string stays Nothing when no window in the chain supplied the Unit Type
            ' question.
            If Q5_UnitType_UnitType IsNot Nothing Then Me.QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            ' The window is stored before any lookup runs, so both routines see it.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' A third holder with the same two groups and five question slots, Quantity in Q2 and Family
    ''' in Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE276

        ''' <summary>
        ''' Stays as passed in; the lookups read it but never replace it with the parent window.
        ''' </summary>
        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassQuantityAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassFamilyAnswer As String

        'Question Group
        Public Group4_UnitType As QuestionGroup

        ' Question 
        Public Q5_UnitType_UnitType As Question
        'Answer Variable 
        Public QV5_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' A Nothing window ends the routine before any field is touched.
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
                Q3_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            ' The parent fallback covers questions the window itself does not carry.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q2_SidelitePanel_SideliteGlassQuantity)
                If Q3_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q3_SidelitePanel_SideliteGlassFamily)
            End If

            ' Each answer is guarded separately, so one missing question does not stop the other
            ' answer from being read.
            If Q2_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassQuantityAnswer = Q2_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            If Q3_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassFamilyAnswer = Q3_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' The group result may be Nothing, and only the following check protects the Questions
            ' call.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", noGroup, Q5_UnitType_UnitType)
            End If

            ' Holds the backend name, not a display text, as read from CurrentAnswerBackendName.
            If Q5_UnitType_UnitType IsNot Nothing Then Me.QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            ' Assigning first is required by the early exit in both routines.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' A fourth holder with the same layout and lookup order as the three above.
    ''' </summary>
    Private Class WindowInfo_WNAE275

        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassQuantityAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassFamilyAnswer As String

        'Question Group
        Public Group4_UnitType As QuestionGroup

        ' Question 
        Public Q5_UnitType_UnitType As Question
        'Answer Variable 
        Public QV5_UnitType_UnitTypeAnswer As String

        ''' <summary>
        ''' Runs first in the constructor and fills Group1 and the Q2/Q3 slots.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
                Q3_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            ' Both parent searches share one throwaway group local, and its value is never stored
            ' on the holder.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q2_SidelitePanel_SideliteGlassQuantity)
                If Q3_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q3_SidelitePanel_SideliteGlassFamily)
            End If

            If Q2_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassQuantityAnswer = Q2_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            ' The answer is captured at construction and later edits to the question do not reach
            ' this string.
            If Q3_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassFamilyAnswer = Q3_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' Assigned even when the lookup yields Nothing, which leaves Q5 for the parent search.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group4_UnitType IsNot Nothing Then
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", noGroup, Q5_UnitType_UnitType)
            End If

            ' Left Nothing when the question exists nowhere in the window chain.
            If Q5_UnitType_UnitType IsNot Nothing Then Me.QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Runs both routines, so all five question-related fields have been attempted when
        ''' construction ends.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' A sidelite-only holder without Unit Type fields, so its constructor runs just
    ''' InitQuestions1. Family sits in Q2 and Quantity in Q3, the reverse of the holders above.
    ''' </summary>
    Private Class WindowInfo_WNAE365

        ''' <summary>
        ''' Read only by InitQuestions1 in this holder.
        ''' </summary>
        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String

        ''' <summary>
        ''' Family is looked up before Quantity, matching the slot numbering of this holder.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' A Nothing group skips both local question lookups and defers them to the parent.
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                ' Fills Q2 only if the window itself had no Family question.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' Q2 here is Family, so this field holds the Family answer, unlike QV2 in the first
            ' four holders.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' This holder has only the sidelite lookup, so the constructor needs just this one
            ' call.
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same layout and behaviour as WNAE365: Family in Q2 and Quantity in Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE366

        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String

        ''' <summary>
        ''' Local lookup first, parent fallback per empty slot, then a one-time answer read.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                ' The parent is searched by the same group and question names used locally.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            ' The Quantity answer is kept as a backend name string, not converted to a number
            ' here.
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window and fills the two sidelite slots in one call.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Another Family-then-Quantity sidelite holder identical in logic to WNAE365.
    ''' </summary>
    Private Class WindowInfo_WNAE367

        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' A missing group yields Nothing here, and the check below keeps the Questions calls
            ' from running on it.
            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                ' Skipped when the window's own group supplied Family.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            ' Stays Nothing when neither window in the chain has a Family question.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Has no Unit Type routine to run, unlike the first four holders.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' A further sidelite holder with the same two questions in the Family-first order.
    ''' </summary>
    Private Class WindowInfo_WNAE368

        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Guards every access to oWindow in this routine.
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                ' The group found by the parent is not kept; only the question slot is filled.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            ' Read only after both the local and parent searches have had their chance to fill Q3.
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            ' A holder built with Nothing leaves both answer strings Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' A sidelite holder with the same fields and lookup as WNAE365.
    ''' </summary>
    Private Class WindowInfo_WNAE333

        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Returns before touching any field when no window was supplied.
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                ' The fallback applies per question, so Family can come from the parent while
                ' Quantity comes from the window.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            ' Captured once; rebuilding the holder is the only way to pick up a new Quantity
            ' answer.
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Constructor order matters, as in every holder: window first, then lookups.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' The smallest holder, tracking only the Sidelite Glass Family question in one group.
    ''' </summary>
    Private Class WindowInfo_WNAE232

        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ''' <summary>
        ''' Handles the single Family question with the same local-then-parent order.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                ' With the group present but no Family question, Q2 stays Nothing for the parent
                ' search.
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                ' The only parent lookup in this holder, again discarding the group argument.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q2_SidelitePanel_SideliteGlassFamily)
            End If

            ' Holds the Family backend name, or Nothing when no window provided the question.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window, then fills the single question slot.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' A sidelite holder with Family in Q2 and Quantity in Q3, with logic matching WNAE365.
    ''' </summary>
    Private Class WindowInfo_WNAE361

        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String

        ''' <summary>
        ''' Fills the group field and both sidelite slots in the same three steps as the other
        ''' holders.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
                Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim noGroup As QuestionGroup = Nothing
                ' Reached only when this window has a parent; otherwise a locally missing Family
                ' stays Nothing.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", noGroup, Q2_SidelitePanel_SideliteGlassFamily)
                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", noGroup, Q3_SidelitePanel_SideliteGlassQuantity)
            End If

            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then Me.QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            ' A Quantity found only on the parent window is still captured here.
            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then Me.QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Runs the one sidelite routine after the window is stored.
        ''' </summary>
        <JitInPKCaching()> _
        Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE362

        ''' <summary>
        ''' Same field layout as WNAE361, with Family in the Q2 slot and Quantity in Q3, each paired
        ''' with its own answer string.
        ''' </summary>
        Public oWindow As AWindow

        'Question Group
        Public Group1_SidelitePanel As QuestionGroup

        ' Question 
        Public Q2_SidelitePanel_SideliteGlassFamily As Question
        'Answer Variable 
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' Question 
        Public Q3_SidelitePanel_SideliteGlassQuantity As Question
        'Answer Variable 
        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String

    End Class

End Class
