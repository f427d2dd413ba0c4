' Nested holder classes look up a window's configuration questions and answers once, when the
' holder is built, and keep them for the bill-of-materials code. Each constructor stores the
' window and runs its Init routines. These take a named group from the window and named questions
' from that group, and ask the parent window's FindQuestion for any question still missing. They
' then copy out the question's current answer name or float value. Fields that stay unresolved
' keep their defaults: Nothing for groups, questions and answers, -1 for float values, and 0 for
' series and product type. Every CFNotSet/CF Boolean pair starts with NotSet True and CF False,
' and no code in these classes changes either field.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports WeltaRia.PKInterface
Imports WeltaRia.Resource
Imports WeltaRia.Shared
Imports WeltaRia.PKOptimization

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIE654
        ''' <summary>
        ''' The window is stored before InitQuestions1 runs because InitQuestions1 reads oWindow and
        ''' returns at once when it is Nothing. Swapping the two lines would leave every question
        ''' field at its default.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' A Nothing window is allowed here: the method exits early and the group, question and
            ' answer fields keep their default Nothing.
            If oWindow Is Nothing Then Return
            ' Only the window's own Frame group is kept. If the question is later found through
            ' the parent, Group1_Frame still refers to this window's group, or stays Nothing when
            ' the window has none.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If
            ' The parent fallback runs even when the window's own Frame group was missing, so a
            ' child window with no Frame group can still pick up the parent's question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                ' The parent is asked only when the window's own lookup left the question Nothing,
                ' so a question on the window itself wins over the parent's. dummyGroup receives
                ' the group argument of the call and is never read afterwards.
                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", dummyGroup, Q2_Frame_ExteriorFrameMaterial)
            End If
            ' The answer is read after both lookups so that it reflects whichever question was
            ' found. It is a one-time copy: a later change to the answer does not reach QV2 unless
            ' a new holder is built.
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Works like the exterior-material holder above but for the Interior Frame Material question.
    ''' Its public fields are filled once, by the constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIE428
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        ''' <summary>
        ''' Nothing here means that neither the window nor its parent supplied the question. A found
        ''' question gives whatever CurrentAnswerBackendName returned at construction.
        ''' </summary>
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                ' Example: a child window whose Frame group lacks Interior Frame Material, while
                ' its parent has it answered, gets the parent's question here. QV2 then holds the
                ' parent's answer.
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Holds only the window and one CFNotSet/CF pair. The constructor does no lookups, so it never
    ''' touches QuestionGroups or ParentWindow.
    ''' </summary>
    Private Class WindowInfo_WNAIE703
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True while CF_AcI674Cas starts False. Nothing in this class writes either field,
        ''' so both keep these values until other code assigns them.
        ''' </summary>
        Public CFNotSet_AcI674Cas As Boolean = True
        Public CF_AcI674Cas As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Has the same shape as the holder above with a different flag pair. The classes from here
    ''' through WNAIE724 differ only in which CF pair they carry.
    ''' </summary>
    Private Class WindowInfo_WNAIE721
        Public oWindow As AWindow
        Public CFNotSet_ICAP717 As Boolean = True
        Public CF_ICAP717 As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    Private Class WindowInfo_WNAIE722
        Public oWindow As AWindow
        Public CFNotSet_ICAP718 As Boolean = True
        Public CF_ICAP718 As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' The constructor stores the window as given, including Nothing, and leaves the flag pair at
    ''' its declared start values.
    ''' </summary>
    Private Class WindowInfo_WNAIE723
        Public oWindow As AWindow
        Public CFNotSet_ICAP719 As Boolean = True
        Public CF_ICAP719 As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' This is the last of the single-flag holders. Like the others, it keeps a reference to its
    ''' window for as long as the instance lives.
    ''' </summary>
    Private Class WindowInfo_WNAIE724
        Public oWindow As AWindow
        Public CFNotSet_ICAP720 As Boolean = True
        Public CF_ICAP720 As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Its fields and lookup match WNAIE428. These holders share no base class, so a change to the
    ''' interior-material lookup has to be repeated in each class that carries it.
    ''' </summary>
    Private Class WindowInfo_WNAIE442
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Carries the same flag pair names as WNAIE703 but in a separate class, so assigning the flag
    ''' on an instance of one class leaves instances of the other untouched.
    ''' </summary>
    Private Class WindowInfo_WNAIE702
        Public oWindow As AWindow
        Public CFNotSet_AcI674Cas As Boolean = True
        Public CF_AcI674Cas As Boolean
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Caches both the interior and the exterior frame-material answers of one window, together
    ''' with one flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE717
        Public oWindow As AWindow
        ''' <summary>
        ''' Follows the same starting state as the other pairs: NotSet True and the flag False, with
        ''' nothing here changing them.
        ''' </summary>
        Public CFNotSet_HasOutswingMainWindow As Boolean = True
        Public CF_HasOutswingMainWindow As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                ' Both questions come from the same Frame group lookup. If the group is missing,
                ' both stay Nothing and both go to the parent fallback.
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q3_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' One dummyGroup serves both parent lookups. Its value is never read, so the
                ' second call overwriting it changes nothing the class keeps.
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
                ' Each question falls back on its own. For example, the interior question can come
                ' from the child window while the exterior one is found only on the parent.
                If Q3_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", dummyGroup, Q3_Frame_ExteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            ' The two answers are read independently, so either QV field can be Nothing while the
            ' other is set.
            If Q3_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV3_Frame_ExteriorFrameMaterialAnswer = Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Caches the interior material answer plus five flag pairs. Only the group, question and
    ''' answer fields are filled at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE718
        Public oWindow As AWindow
        ''' <summary>
        ''' Each CFNotSet field here starts True and its CF partner False. The question lookup below
        ''' does not read or write any of them.
        ''' </summary>
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A15I709Cs As Boolean = True
        Public CF_A15I709Cs As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                ' The parent lookup is skipped entirely when the window has no ParentWindow, so a
                ' top-level window without the question leaves QV2 Nothing.
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Uses the same interior-material lookup as WNAIE718 but with seven flag pairs: a third
    ''' A11I517 flag, and A11I482 and A11I483 pairs in place of A11I481.
    ''' </summary>
    Private Class WindowInfo_WNAIE719
        Public oWindow As AWindow
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public CFNotSet_A15I709Cs As Boolean = True
        Public CF_A15I709Cs As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' The early return happens before any field other than oWindow is touched, while the
            ' declared initializers for the flag pairs have already run.
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Carries six flag pairs, with the A16 and A15 pairs declared in the opposite order to
    ''' WNAIE719. Each field is initialized on its own, so this order does not change any value.
    ''' </summary>
    Private Class WindowInfo_WNAIE720
        Public oWindow As AWindow
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A16I709Cs As Boolean = True
        Public CF_A16I709Cs As Boolean
        Public CFNotSet_A15I709Cs As Boolean = True
        Public CF_A15I709Cs As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        ''' <summary>
        ''' Field initializers run before the constructor body, so the flag pairs already hold their
        ''' start values even when the window passed in is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' The largest holder here: it takes the series and product type from the window, plus five
    ''' Frame questions and two Unit Type questions, each resolved with the same rule of the
    ''' window's own group first, then the parent.
    ''' </summary>
    Private Class WindowInfo_WNAIE257
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts as the ProductTypes value with underlying number 0 and keeps it when the window
        ''' is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = 0
        ''' <summary>
        ''' Holds the text that ToString gives for the window's base product type. It stays Nothing
        ''' when the window is Nothing.
        ''' </summary>
        Public sBasePType As String
        Public CFNotSet_A11I652Cleft As Boolean = True
        Public CF_A11I652Cleft As Boolean
        Public CFNotSet_A11I652Ccenter As Boolean = True
        Public CF_A11I652Ccenter As Boolean
        Public CFNotSet_A11I652Cright As Boolean = True
        Public CF_A11I652Cright As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric As Question
        ''' <summary>
        ''' -1 marks that no custom width question was found. Once a question is found, its
        ''' CurrentFloatValue replaces this even if that value is 0 or negative, so -1 alone cannot
        ''' tell a missing question from a stored -1.
        ''' </summary>
        Public QV2_Frame_CustomInteriorJambExtensionWidthFloatValue As Single = -1
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        Public Q4_Frame_JambWidth As Question
        Public QV4_Frame_JambWidthAnswer As String
        Public Q5_Frame_TransomFrameMaterial As Question
        Public QV5_Frame_TransomFrameMaterialAnswer As String
        Public Q6_Frame_SillType As Question
        Public QV6_Frame_SillTypeAnswer As String
        Public Group7_UnitType As QuestionGroup
        Public Q8_UnitType_MullingConstructionMethod As Question
        Public QV8_UnitType_MullingConstructionMethodAnswer As String
        Public Q9_UnitType_SwingOrientation As Question
        Public QV9_UnitType_SwingOrientationAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields and the two question routines each check oWindow themselves, and
            ' none reads what another writes, so their order does not change the results. All
            ' three must still run after oWindow is assigned.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Series and product type are copied once. Later changes on the window are not
            ' reflected in these fields.
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            ' The ToString result is stored rather than the value itself, so the field holds the
            ' text as it was at construction.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' All five Frame questions depend on one group lookup. A missing group leaves all five
            ' Nothing and sends each of them to the parent.
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group1_Frame.Questions("Custom Interior Jamb Extension Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q5_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                Q6_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If
            ' Each of the five questions is retried on the parent independently, so the finished
            ' holder can mix questions from the window and from its parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", dummyGroup, Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", dummyGroup, Q3_Frame_OtherJambExtensionWidth)
                If Q4_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", dummyGroup, Q4_Frame_JambWidth)
                If Q5_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", dummyGroup, Q5_Frame_TransomFrameMaterial)
                If Q6_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", dummyGroup, Q6_Frame_SillType)
            End If
            If Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric IsNot Nothing Then
                ' Unlike the other questions, this one is read as a number through
                ' CurrentFloatValue rather than as an answer name.
                QV2_Frame_CustomInteriorJambExtensionWidthFloatValue = Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
            End If
            If Q3_Frame_OtherJambExtensionWidth IsNot Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Q4_Frame_JambWidth IsNot Nothing Then
                QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q5_Frame_TransomFrameMaterial IsNot Nothing Then
                QV5_Frame_TransomFrameMaterialAnswer = Q5_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Q6_Frame_SillType IsNot Nothing Then
                QV6_Frame_SillTypeAnswer = Q6_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            ' The Unit Type group is looked up separately from Frame, so a missing Unit Type group
            ' affects only the two Unit Type questions.
            Group7_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group7_UnitType IsNot Nothing Then
                Q8_UnitType_MullingConstructionMethod = Group7_UnitType.Questions("Mulling Construction Method")
                Q9_UnitType_SwingOrientation = Group7_UnitType.Questions("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                ' The parent search names the Unit Type group, matching the group used in the
                ' window's own lookup just above.
                If Q8_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", dummyGroup, Q8_UnitType_MullingConstructionMethod)
                If Q9_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", dummyGroup, Q9_UnitType_SwingOrientation)
            End If
            If Q8_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV8_UnitType_MullingConstructionMethodAnswer = Q8_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            ' Swing orientation is read last. Like the others, it stays Nothing when neither the
            ' window nor the parent supplied the question.
            If Q9_UnitType_SwingOrientation IsNot Nothing Then
                QV9_UnitType_SwingOrientationAnswer = Q9_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' A smaller holder in the style of WNAIE257 that keeps the product type, the custom interior
    ''' jamb width as a float, and the transom frame material answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE539
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric As Question
        ''' <summary>
        ''' Uses the same -1 default as WNAIE257 for a width question that was not found.
        ''' </summary>
        Public QV2_Frame_CustomInteriorJambExtensionWidthFloatValue As Single = -1
        Public Q3_Frame_TransomFrameMaterial As Question
        Public QV3_Frame_TransomFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs first but shares no data with InitQuestions1, so either order
            ' gives the same fields.
            InitOtherFields()
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Group1_Frame.Questions("Custom Interior Jamb Extension Width")
                Q3_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", dummyGroup, Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                If Q3_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", dummyGroup, Q3_Frame_TransomFrameMaterial)
            End If
            ' The float and the text answer are read independently, so the width can stay -1 while
            ' the transom material is set, or the other way round.
            If Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric IsNot Nothing Then
                QV2_Frame_CustomInteriorJambExtensionWidthFloatValue = Q2_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
            End If
            If Q3_Frame_TransomFrameMaterial IsNot Nothing Then
                QV3_Frame_TransomFrameMaterialAnswer = Q3_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Another interior-material holder whose fields and lookup match WNAIE428 and WNAIE442.
    ''' </summary>
    Private Class WindowInfo_WNAIE264
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Does the interior-material lookup and carries four flag pairs: one A11I517 pair and the
    ''' A11I481, A11I482 and A11I483 pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE266
        Public oWindow As AWindow
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIE709
        ''' <summary>
        ''' Declares the window and the interior-material fields. InitQuestions1 below relies on
        ''' oWindow having been set before it runs, and otherwise returns straight away.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", dummyGroup, Q2_Frame_InteriorFrameMaterial)
            End If
            ' As in the other holders, the answer name is copied only when a question was found on
            ' the window or its parent, and stays Nothing otherwise.
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub
    End Class
End Class
