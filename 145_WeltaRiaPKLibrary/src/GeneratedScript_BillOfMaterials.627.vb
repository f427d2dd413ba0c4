' Collects, for one configurator window or grille app at a time, the questions the
' bill-of-materials code reads, plus a snapshot of each question's current answer backend name.
' Each constructor stores its AWindow or AGrilleApp in a field and then runs its Init methods in a
' fixed sequence. InitOtherFields copies scalar values. Each InitQuestionsN looks up a named group
' on the window, takes named questions from it, asks the parent window for any question still
' missing, and copies the answers into the QV string fields. Values are read only during
' construction, so a later answer change needs a new instance to be seen.
Imports System.Math
Imports WeltaRia
Imports ZALDETIA.ProductConfiguratorPK
Imports ZALDETIA.ProductConfiguratorPK.BOMElementHelper
Imports ZALDETIA.PeerElements
Imports System.Runtime.InteropServices.Marshal
Imports ZALDETIA.ProductConfiguratorPK.BOMConstructionControl
Imports ZALDETIA.DBLinkCOM
Imports ZALDETIA.PKLibPlus
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInfo & QuestionValues classes"
    '
    Partial Private Class WindowInfo_WNAE39

        'This is the initialization for questions in group: Unit Type for product type: All Others
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            ' With no window, every field this method touches keeps its default. The question
            ' stays Nothing and its answer string stays Nothing rather than empty, so readers of
            ' QV4_UnitType_UnitTypeAnswer must test for Nothing.
            If oWindow Is Nothing Then Exit Sub
            ' When this group lookup yields Nothing, the direct question lookup is skipped and
            ' Q4_UnitType_UnitType is left for the parent fallback below.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            ' The fallback runs only for a question the window itself did not supply. A child
            ' window therefore inherits the parent's Unit Type question, while its own question,
            ' when present, always takes priority. Only the direct ParentWindow is asked from
            ' here.
            If oWindow.ParentWindow IsNot Nothing Then
                ' This local only receives FindQuestion's group output and is dropped when the
                ' method ends. Group3_UnitType therefore never points at the parent's group, even
                ' when the question came from there.
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    ' The question field is passed to FindQuestion as its last argument. Whatever
                    ' the field holds after the call is what the answer check below sees.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", ParentQuestionGroup, Q4_UnitType_UnitType)
                End If
            End If
            ' The answer is copied only after both lookup stages, so an inherited question gets
            ' its answer too. Example: with no own group and no parent window, the answer stays
            ' Nothing. With no own group but a parent that has the question, the answer becomes
            ' the parent's current backend name.
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window and then fills the question fields from it in two calls,
        ''' InitQuestions1 before InitQuestions2. Nothing is refreshed after the constructor
        ''' returns.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The field must be set before the Init calls. They read Me.oWindow, not the parameter
            ' that shadows it here, and each one exits at once when that field is Nothing.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds, for one window, its product type and the Door Panel, Sidelite Panel and Unit Type
    ''' questions with their answers. Within this class the public fields are written only by the
    ''' Init methods the constructor runs, so an instance is a one-time snapshot.
    ''' </summary>
    Private Class WindowInfo_WNAE42

        ''' <summary>
        ''' Every Init method reads this field. When it is Nothing, each other field keeps its
        ''' default and the constructor still completes without error.
        ''' </summary>
        Public oWindow As AWindow                           'Temporary Field
        ''' <summary>
        ''' Starts at 0, so a window-less instance reports product type 0 instead of failing.
        ''' </summary>
        Public iPType As ProductTypes = 0                           'Window.ProductType
        ''' <summary>
        ''' Holds only this window's own Door Panel group. Questions found through the parent
        ''' fallback do not set it, so it can be Nothing while the Door Panel question fields below
        ''' are filled.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup             'Temporary Field
        Public Q2_DoorPanel_DoorGlassFamily As Question             'Temporary Field
        ''' <summary>
        ''' Each QV string pairs with the Q field declared just before it. It holds that question's
        ''' backend answer name as read at construction, or Nothing when no question was found on
        ''' the window or its parent.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String             'Temporary Field
        Public Q3_DoorPanel_StandardGlazingMethod As Question             'Temporary Field
        Public QV3_DoorPanel_StandardGlazingMethodAnswer As String             'Temporary Field
        Public Q4_DoorPanel_NovatechGlassName As Question             'Temporary Field
        Public QV4_DoorPanel_NovatechGlassNameAnswer As String             'Temporary Field
        Public Q5_DoorPanel_SpecialtyGlassName As Question             'Temporary Field
        Public QV5_DoorPanel_SpecialtyGlassNameAnswer As String             'Temporary Field
        Public Q9_DoorPanel_GlassMoulding As Question             'Temporary Field
        Public QV9_DoorPanel_GlassMouldingAnswer As String             'Temporary Field
        Public Q10_DoorPanel_PanelNeeded As Question             'Temporary Field
        Public QV10_DoorPanel_PanelNeededAnswer As String             'Temporary Field
        ''' <summary>
        ''' InitQuestions2 reads this group for every window; its code contains no product-type
        ''' test.
        ''' </summary>
        Public Group6_SidelitePanel As QuestionGroup             'Temporary Field
        Public Q7_SidelitePanel_SideliteNovatechGlassName As Question             'Temporary Field
        Public QV7_SidelitePanel_SideliteNovatechGlassNameAnswer As String             'Temporary Field
        Public Q8_SidelitePanel_SideliteSpecialtyGlassName As Question             'Temporary Field
        Public QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String             'Temporary Field
        ''' <summary>
        ''' Set only from this window's own Unit Type group, in the same way as the Door Panel group
        ''' above.
        ''' </summary>
        Public Group11_UnitType As QuestionGroup             'Temporary Field
        Public Q12_UnitType_UnitType As Question             'Temporary Field
        Public QV12_UnitType_UnitTypeAnswer As String             'Temporary Field
        'This is the code to initialize other fields [Category 4]
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' iPType is a plain copy, so a later change to the window's product type is not
            ' reflected in this instance.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        'This is the initialization for questions in group: Door Panel for all product types
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Leaves all Door Panel fields at their defaults when there is no window.
            If oWindow Is Nothing Then Exit Sub
            ' The group and its six questions are fetched by display name, so these strings must
            ' match the names used in the product configuration. A question the group does not
            ' yield stays Nothing and falls through to the parent lookup.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions("Standard Glazing Method")
                Q4_DoorPanel_NovatechGlassName = Group1_DoorPanel.Questions("Novatech Glass Name")
                Q5_DoorPanel_SpecialtyGlassName = Group1_DoorPanel.Questions("Specialty Glass Name")
                Q9_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
                Q10_DoorPanel_PanelNeeded = Group1_DoorPanel.Questions("Panel Needed")
            End If
            ' Each of the six questions is checked on its own, so one instance can mix questions
            ' from this window and its parent. Example: if the window's Door Panel group has
            ' everything except Glass Moulding, only Q9_DoorPanel_GlassMoulding is taken from the
            ' parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One local is reused for all six FindQuestion calls. Its value is never read
                ' afterwards, so overwriting it between calls has no effect on the result.
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", ParentQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_StandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", ParentQuestionGroup, Q3_DoorPanel_StandardGlazingMethod)
                End If
                If Q4_DoorPanel_NovatechGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", ParentQuestionGroup, Q4_DoorPanel_NovatechGlassName)
                End If
                If Q5_DoorPanel_SpecialtyGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", ParentQuestionGroup, Q5_DoorPanel_SpecialtyGlassName)
                End If
                If Q9_DoorPanel_GlassMoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", ParentQuestionGroup, Q9_DoorPanel_GlassMoulding)
                End If
                If Q10_DoorPanel_PanelNeeded Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", ParentQuestionGroup, Q10_DoorPanel_PanelNeeded)
                End If
            End If
            ' The answer copies must stay after the fallback block. If they came first, every
            ' question supplied by the parent would leave its QV field Nothing even though the
            ' question was found.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV3_DoorPanel_StandardGlazingMethodAnswer = Q3_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q4_DoorPanel_NovatechGlassName IsNot Nothing Then
                QV4_DoorPanel_NovatechGlassNameAnswer = Q4_DoorPanel_NovatechGlassName.CurrentAnswerBackendName
            End If
            If Q5_DoorPanel_SpecialtyGlassName IsNot Nothing Then
                QV5_DoorPanel_SpecialtyGlassNameAnswer = Q5_DoorPanel_SpecialtyGlassName.CurrentAnswerBackendName
            End If
            If Q9_DoorPanel_GlassMoulding IsNot Nothing Then
                QV9_DoorPanel_GlassMouldingAnswer = Q9_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If
            If Q10_DoorPanel_PanelNeeded IsNot Nothing Then
                QV10_DoorPanel_PanelNeededAnswer = Q10_DoorPanel_PanelNeeded.CurrentAnswerBackendName
            End If
        End Sub
        'This is the initialization for questions in group: Sidelite Panel for product type: 8
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            ' An early exit leaves both sidelite questions and their answers Nothing.
            If oWindow Is Nothing Then Exit Sub
            ' The sidelite questions come from their own group. A window lacking that group still
            ' gets Door Panel and Unit Type values from the other Init methods.
            Group6_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group6_SidelitePanel IsNot Nothing Then
                Q7_SidelitePanel_SideliteNovatechGlassName = Group6_SidelitePanel.Questions("Sidelite Novatech Glass Name")
                Q8_SidelitePanel_SideliteSpecialtyGlassName = Group6_SidelitePanel.Questions("Sidelite Specialty Glass Name")
            End If
            ' As with the door panel, the parent is asked only for a sidelite question this window
            ' did not provide, and each of the two is looked up independently.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q7_SidelitePanel_SideliteNovatechGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", ParentQuestionGroup, Q7_SidelitePanel_SideliteNovatechGlassName)
                End If
                If Q8_SidelitePanel_SideliteSpecialtyGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", ParentQuestionGroup, Q8_SidelitePanel_SideliteSpecialtyGlassName)
                End If
            End If
            ' Runs after the parent fallback, so an inherited sidelite question still yields its
            ' answer. A question found nowhere leaves its answer Nothing.
            If Q7_SidelitePanel_SideliteNovatechGlassName IsNot Nothing Then
                QV7_SidelitePanel_SideliteNovatechGlassNameAnswer = Q7_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SideliteSpecialtyGlassName IsNot Nothing Then
                QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Q8_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
            End If
        End Sub
        'This is the initialization for questions in group: Unit Type for all others
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            ' Same pattern for the single Unit Type question: own group first, then the parent,
            ' then the answer copy.
            If oWindow Is Nothing Then Exit Sub
            Group11_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group11_UnitType IsNot Nothing Then
                Q12_UnitType_UnitType = Group11_UnitType.Questions("Unit Type")
            End If
            ' A window without a parent can only get the Unit Type question from its own group.
            ' Otherwise Q12_UnitType_UnitType and its answer stay Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q12_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", ParentQuestionGroup, Q12_UnitType_UnitType)
                End If
            End If
            ' Reads the answer once. A later change to the Unit Type answer is not seen by this
            ' instance.
            If Q12_UnitType_UnitType IsNot Nothing Then
                QV12_UnitType_UnitTypeAnswer = Q12_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        'End of Question initialization
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Must come before the Init calls, because each one reads the field and stops early
            ' when it is Nothing.
            Me.oWindow = oWindow
            ' Each Init method writes only its own fields and reads only oWindow, so the order of
            ' the four calls does not change the results. Only the field assignment above has to
            ' come first.
            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
            Call InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields, steps and lookup order as WindowInfo_WNAE42. Only the header comments
    ''' differ, and no product type is tested in its code, so a change to one class's lookups has to
    ''' be made in the other by hand to keep them alike.
    ''' </summary>
    Private Class WindowInfo_WNAE43

        Public oWindow As AWindow                           'Temporary Field
        Public iPType As ProductTypes = 0                           'Window.ProductType
        Public Group1_DoorPanel As QuestionGroup             'Temporary Field
        Public Q2_DoorPanel_DoorGlassFamily As Question             'Temporary Field
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String             'Temporary Field
        Public Q3_DoorPanel_StandardGlazingMethod As Question             'Temporary Field
        Public QV3_DoorPanel_StandardGlazingMethodAnswer As String             'Temporary Field
        Public Q4_DoorPanel_NovatechGlassName As Question             'Temporary Field
        Public QV4_DoorPanel_NovatechGlassNameAnswer As String             'Temporary Field
        Public Q5_DoorPanel_SpecialtyGlassName As Question             'Temporary Field
        Public QV5_DoorPanel_SpecialtyGlassNameAnswer As String             'Temporary Field
        Public Q9_DoorPanel_GlassMoulding As Question             'Temporary Field
        Public QV9_DoorPanel_GlassMouldingAnswer As String             'Temporary Field
        Public Q10_DoorPanel_PanelNeeded As Question             'Temporary Field
        Public QV10_DoorPanel_PanelNeededAnswer As String             'Temporary Field
        Public Group6_SidelitePanel As QuestionGroup             'Temporary Field
        Public Q7_SidelitePanel_SideliteNovatechGlassName As Question             'Temporary Field
        Public QV7_SidelitePanel_SideliteNovatechGlassNameAnswer As String             'Temporary Field
        Public Q8_SidelitePanel_SideliteSpecialtyGlassName As Question             'Temporary Field
        Public QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String             'Temporary Field
        Public Group11_UnitType As QuestionGroup             'Temporary Field
        Public Q12_UnitType_UnitType As Question             'Temporary Field
        Public QV12_UnitType_UnitTypeAnswer As String             'Temporary Field
        'This is the code to initialize other fields [Category 4]
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Copies the product type once. A Nothing window leaves iPType at 0.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        'This is the initialization for questions in group: Door Panel for all product types
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Without a window, all six Door Panel questions and answers remain Nothing.
            If oWindow Is Nothing Then Exit Sub
            ' A Door Panel group this window lacks is not an error. The parent fallback below can
            ' still supply every question in it.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions("Standard Glazing Method")
                Q4_DoorPanel_NovatechGlassName = Group1_DoorPanel.Questions("Novatech Glass Name")
                Q5_DoorPanel_SpecialtyGlassName = Group1_DoorPanel.Questions("Specialty Glass Name")
                Q9_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
                Q10_DoorPanel_PanelNeeded = Group1_DoorPanel.Questions("Panel Needed")
            End If
            ' The parent is asked once per question that is still Nothing. A question this window
            ' already has is never replaced by the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' FindQuestion writes its group result here and it is not kept. Group1_DoorPanel
                ' therefore reflects this window's group only.
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", ParentQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_StandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", ParentQuestionGroup, Q3_DoorPanel_StandardGlazingMethod)
                End If
                If Q4_DoorPanel_NovatechGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", ParentQuestionGroup, Q4_DoorPanel_NovatechGlassName)
                End If
                If Q5_DoorPanel_SpecialtyGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", ParentQuestionGroup, Q5_DoorPanel_SpecialtyGlassName)
                End If
                If Q9_DoorPanel_GlassMoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", ParentQuestionGroup, Q9_DoorPanel_GlassMoulding)
                End If
                If Q10_DoorPanel_PanelNeeded Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", ParentQuestionGroup, Q10_DoorPanel_PanelNeeded)
                End If
            End If
            ' The answer copies run after the fallback, so inherited questions also have their
            ' answers. Any question found nowhere leaves its QV string Nothing, not empty.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV3_DoorPanel_StandardGlazingMethodAnswer = Q3_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q4_DoorPanel_NovatechGlassName IsNot Nothing Then
                QV4_DoorPanel_NovatechGlassNameAnswer = Q4_DoorPanel_NovatechGlassName.CurrentAnswerBackendName
            End If
            If Q5_DoorPanel_SpecialtyGlassName IsNot Nothing Then
                QV5_DoorPanel_SpecialtyGlassNameAnswer = Q5_DoorPanel_SpecialtyGlassName.CurrentAnswerBackendName
            End If
            If Q9_DoorPanel_GlassMoulding IsNot Nothing Then
                QV9_DoorPanel_GlassMouldingAnswer = Q9_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If
            If Q10_DoorPanel_PanelNeeded IsNot Nothing Then
                QV10_DoorPanel_PanelNeededAnswer = Q10_DoorPanel_PanelNeeded.CurrentAnswerBackendName
            End If
        End Sub
        'This is the initialization for questions in group: Sidelite Panel for product types: 10, 21, 22
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            ' An early exit here only affects the sidelite fields; the other Init methods make the
            ' same check on their own.
            If oWindow Is Nothing Then Exit Sub
            Group6_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group6_SidelitePanel IsNot Nothing Then
                Q7_SidelitePanel_SideliteNovatechGlassName = Group6_SidelitePanel.Questions("Sidelite Novatech Glass Name")
                Q8_SidelitePanel_SideliteSpecialtyGlassName = Group6_SidelitePanel.Questions("Sidelite Specialty Glass Name")
            End If
            ' Each sidelite question missing here is asked of the parent window separately.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q7_SidelitePanel_SideliteNovatechGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", ParentQuestionGroup, Q7_SidelitePanel_SideliteNovatechGlassName)
                End If
                If Q8_SidelitePanel_SideliteSpecialtyGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", ParentQuestionGroup, Q8_SidelitePanel_SideliteSpecialtyGlassName)
                End If
            End If
            ' A sidelite answer is Nothing whenever its question was found neither on this window
            ' nor on the parent.
            If Q7_SidelitePanel_SideliteNovatechGlassName IsNot Nothing Then
                QV7_SidelitePanel_SideliteNovatechGlassNameAnswer = Q7_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SideliteSpecialtyGlassName IsNot Nothing Then
                QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Q8_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
            End If
        End Sub
        'This is the initialization for questions in group: Unit Type for all others
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            ' The Unit Type lookup is repeated per class rather than shared, so each class holds
            ' its own snapshot of that answer.
            If oWindow Is Nothing Then Exit Sub
            Group11_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group11_UnitType IsNot Nothing Then
                Q12_UnitType_UnitType = Group11_UnitType.Questions("Unit Type")
            End If
            ' The parent fallback only runs when this window did not yield the Unit Type question
            ' itself.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q12_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", ParentQuestionGroup, Q12_UnitType_UnitType)
                End If
            End If
            If Q12_UnitType_UnitType IsNot Nothing Then
                QV12_UnitType_UnitTypeAnswer = Q12_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        'End of Question initialization
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The window field is assigned first, so the Init methods see it. The Init calls then
            ' run in a sequence whose relative order does not affect the values they store.
            Me.oWindow = oWindow
            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
            Call InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Another snapshot class with the same field layout and lookups as WindowInfo_WNAE42. Its code
    ''' also runs the sidelite lookup for every window, whatever product type the header comments
    ''' name.
    ''' </summary>
    Private Class WindowInfo_WNAE44

        Public oWindow As AWindow                           'Temporary Field
        Public iPType As ProductTypes = 0                           'Window.ProductType
        Public Group1_DoorPanel As QuestionGroup             'Temporary Field
        Public Q2_DoorPanel_DoorGlassFamily As Question             'Temporary Field
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String             'Temporary Field
        Public Q3_DoorPanel_StandardGlazingMethod As Question             'Temporary Field
        Public QV3_DoorPanel_StandardGlazingMethodAnswer As String             'Temporary Field
        Public Q4_DoorPanel_NovatechGlassName As Question             'Temporary Field
        Public QV4_DoorPanel_NovatechGlassNameAnswer As String             'Temporary Field
        Public Q5_DoorPanel_SpecialtyGlassName As Question             'Temporary Field
        Public QV5_DoorPanel_SpecialtyGlassNameAnswer As String             'Temporary Field
        Public Q9_DoorPanel_GlassMoulding As Question             'Temporary Field
        Public QV9_DoorPanel_GlassMouldingAnswer As String             'Temporary Field
        Public Q10_DoorPanel_PanelNeeded As Question             'Temporary Field
        Public QV10_DoorPanel_PanelNeededAnswer As String             'Temporary Field
        Public Group6_SidelitePanel As QuestionGroup             'Temporary Field
        Public Q7_SidelitePanel_SideliteNovatechGlassName As Question             'Temporary Field
        Public QV7_SidelitePanel_SideliteNovatechGlassNameAnswer As String             'Temporary Field
        Public Q8_SidelitePanel_SideliteSpecialtyGlassName As Question             'Temporary Field
        Public QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String             'Temporary Field
        Public Group11_UnitType As QuestionGroup             'Temporary Field
        Public Q12_UnitType_UnitType As Question             'Temporary Field
        Public QV12_UnitType_UnitTypeAnswer As String             'Temporary Field
        'This is the code to initialize other fields [Category 4]
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Copies the product type once. A Nothing window leaves iPType at 0.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        'This is the initialization for questions in group: Door Panel for all product types [Category 4]
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' With no window, all Door Panel fields keep their defaults.
            If oWindow Is Nothing Then Exit Sub
            ' Every question below is fetched only when the group itself was found. A missing
            ' group sends all six questions to the parent lookup.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions("Standard Glazing Method")
                Q4_DoorPanel_NovatechGlassName = Group1_DoorPanel.Questions("Novatech Glass Name")
                Q5_DoorPanel_SpecialtyGlassName = Group1_DoorPanel.Questions("Specialty Glass Name")
                Q9_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
                Q10_DoorPanel_PanelNeeded = Group1_DoorPanel.Questions("Panel Needed")
            End If
            ' Each Door Panel question is filled from the parent only when this window left it
            ' Nothing. Example: if the window has no Door Panel group and the parent has all six
            ' questions, all six Q fields are filled from the parent while Group1_DoorPanel stays
            ' Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", ParentQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_StandardGlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", ParentQuestionGroup, Q3_DoorPanel_StandardGlazingMethod)
                End If
                If Q4_DoorPanel_NovatechGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", ParentQuestionGroup, Q4_DoorPanel_NovatechGlassName)
                End If
                If Q5_DoorPanel_SpecialtyGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", ParentQuestionGroup, Q5_DoorPanel_SpecialtyGlassName)
                End If
                If Q9_DoorPanel_GlassMoulding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", ParentQuestionGroup, Q9_DoorPanel_GlassMoulding)
                End If
                If Q10_DoorPanel_PanelNeeded Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", ParentQuestionGroup, Q10_DoorPanel_PanelNeeded)
                End If
            End If
            ' Answers are taken after both lookup stages, so parent-supplied questions also report
            ' their current backend names.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
            If Q3_DoorPanel_StandardGlazingMethod IsNot Nothing Then
                QV3_DoorPanel_StandardGlazingMethodAnswer = Q3_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If Q4_DoorPanel_NovatechGlassName IsNot Nothing Then
                QV4_DoorPanel_NovatechGlassNameAnswer = Q4_DoorPanel_NovatechGlassName.CurrentAnswerBackendName
            End If
            If Q5_DoorPanel_SpecialtyGlassName IsNot Nothing Then
                QV5_DoorPanel_SpecialtyGlassNameAnswer = Q5_DoorPanel_SpecialtyGlassName.CurrentAnswerBackendName
            End If
            If Q9_DoorPanel_GlassMoulding IsNot Nothing Then
                QV9_DoorPanel_GlassMouldingAnswer = Q9_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If
            If Q10_DoorPanel_PanelNeeded IsNot Nothing Then
                QV10_DoorPanel_PanelNeededAnswer = Q10_DoorPanel_PanelNeeded.CurrentAnswerBackendName
            End If
        End Sub
        'This is the initialization for questions in group: Sidelite Panel for product types: 7, 23, 24
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            ' Without a window, both sidelite questions and their answers stay Nothing.
            If oWindow Is Nothing Then Exit Sub
            Group6_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group6_SidelitePanel IsNot Nothing Then
                Q7_SidelitePanel_SideliteNovatechGlassName = Group6_SidelitePanel.Questions("Sidelite Novatech Glass Name")
                Q8_SidelitePanel_SideliteSpecialtyGlassName = Group6_SidelitePanel.Questions("Sidelite Specialty Glass Name")
            End If
            ' The sidelite fallback follows the same per-question rule as the Door Panel block.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q7_SidelitePanel_SideliteNovatechGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", ParentQuestionGroup, Q7_SidelitePanel_SideliteNovatechGlassName)
                End If
                If Q8_SidelitePanel_SideliteSpecialtyGlassName Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", ParentQuestionGroup, Q8_SidelitePanel_SideliteSpecialtyGlassName)
                End If
            End If
            ' A sidelite answer stays Nothing only when its question was found nowhere.
            If Q7_SidelitePanel_SideliteNovatechGlassName IsNot Nothing Then
                QV7_SidelitePanel_SideliteNovatechGlassNameAnswer = Q7_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SideliteSpecialtyGlassName IsNot Nothing Then
                QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Q8_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
            End If
        End Sub
        'This is the initialization for questions in group: Unit Type for all others [Category 4]
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            ' The Unit Type question is read again here, independent of any other class's copy of
            ' it.
            If oWindow Is Nothing Then Exit Sub
            Group11_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group11_UnitType IsNot Nothing Then
                Q12_UnitType_UnitType = Group11_UnitType.Questions("Unit Type")
            End If
            ' A child window inherits the Unit Type question from its parent only when its own
            ' group did not yield one.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q12_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", ParentQuestionGroup, Q12_UnitType_UnitType)
                End If
            End If
            If Q12_UnitType_UnitType IsNot Nothing Then
                QV12_UnitType_UnitTypeAnswer = Q12_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        'End of Question initialization
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before the Init calls, which all read the field and stop
            ' at once when it is Nothing.
            Me.oWindow = oWindow
            Call InitOtherFields()
            Call InitQuestions1()
            Call InitQuestions2()
            Call InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window and one pair of Boolean flags. Its constructor runs no Init method, so
    ''' nothing is read from the window when an instance is built.
    ''' </summary>
    Private Class WindowInfo_WNAE45

        Public oWindow As AWindow                           'Temporary Field
        ''' <summary>
        ''' CFNotSet_A36I873Cpto starts True and CF_A36I873Cpto starts False. No code in this class
        ''' changes either one, so any other value comes from code outside it.
        ''' </summary>
        Public CFNotSet_A36I873Cpto As Boolean = True            'Temporary Field
        Public CF_A36I873Cpto As Boolean             'Temporary Field

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Only stores the window; it does not check it for Nothing.
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Applies the same snapshot pattern to a grille app instead of a window. The constructor
    ''' stores the AGrilleApp and copies its GAI value once.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE45

        Public ga As AGrilleApp                             'Temporary Field
        ''' <summary>
        ''' Stays 0 when the grille app is Nothing, because InitOtherFields exits before reading
        ''' GAI.
        ''' </summary>
        Public iGAI As Integer                       'Temporary Field
        'This is the code to initialize other fields [Category 4]
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            ' A plain copy, so a later change to the grille app's GAI is not reflected here.
            iGAI = ga.GAI
        End Sub


        <JitInPKCaching()>
        Public Sub New(ByVal ga As AGrilleApp)
            ' Must precede InitOtherFields, which reads this field rather than the constructor
            ' parameter.
            Me.ga = ga
            Call InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Combines two flag pairs with a single Unit Type question, Mulling Construction Method, read
    ''' from this window or its parent.
    ''' </summary>
    Private Class WindowInfo_WNAE29

        Public oWindow As AWindow                           'Temporary Field
        ''' <summary>
        ''' Each CFNotSet field starts True and its CF partner starts False. This class never
        ''' changes them after construction.
        ''' </summary>
        Public CFNotSet_A11I517C1 As Boolean = True            'Temporary Field
        Public CF_A11I517C1 As Boolean             'Temporary Field
        Public CFNotSet_A11I706C1 As Boolean = True            'Temporary Field
        Public CF_A11I706C1 As Boolean             'Temporary Field
        ''' <summary>
        ''' Set only from this window's own Unit Type group. A question supplied by the parent
        ''' leaves it Nothing.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup             'Temporary Field
        Public Q2_UnitType_MullingConstructionMethod As Question             'Temporary Field
        Public QV2_UnitType_MullingConstructionMethodAnswer As String             'Temporary Field
        'This is the initialization for questions in group: Unit Type for product type: 2
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Without a window, the question and its answer stay Nothing.
            If oWindow Is Nothing Then Exit Sub
            ' When this window yields no Unit Type group, the question is left Nothing for the
            ' parent fallback below.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            ' The parent is consulted only when this window did not supply Mulling Construction
            ' Method.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", ParentQuestionGroup, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            ' The answer copy follows the fallback, so a question inherited from the parent still
            ' yields its answer. If the question is found nowhere, the answer stays Nothing.
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The field is set before InitQuestions1 runs, because that method reads the field and
            ' returns at once when it is Nothing.
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
#End Region 'WindowInfo & QuestionValues classes
End Class
