' Defines private holder classes that each wrap one AWindow and, when constructed, copy selected
' facts about it into public fields: its product or base product type, its series ID, and the
' current backend answer names of named questions such as Screen Option, Hardware Type or Swing
' Orientation. Every constructor stores the window first and then runs its Init methods. Each Init
' method returns at once when the window is Nothing, which leaves the fields at their defaults.
' Question lookups search the window's own question group by name first, and fall back to
' ParentWindow.FindQuestion only for questions that are still unresolved. Answers are read once,
' so a holder shows the window as it was when the holder was built.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Wraps one window to expose only the Screen Option question. WNAIE478 below has identical
    ''' members and logic, so a change to one lookup is not carried over to the other.
    ''' </summary>
    Private Class WindowInfo_WNAIE241
        ''' <summary>
        ''' Set only by the constructor. Every Init method reads it and treats Nothing as nothing to
        ''' load.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Stays Nothing when the window has no group named Screen. The question may still be found
        ''' through the parent window.
        ''' </summary>
        Public Group1_Screen As QuestionGroup
        ''' <summary>
        ''' Resolved from the window's own Screen group when possible, otherwise from
        ''' ParentWindow.FindQuestion. It stays Nothing if neither source yields it.
        ''' </summary>
        Public Q2_Screen_ScreenOption As Question
        ''' <summary>
        ''' Snapshot of CurrentAnswerBackendName, taken once during construction. It is Nothing when
        ''' the question was not resolved, and with VB's = operator a Nothing string compares equal
        ''' to an empty string.
        ''' </summary>
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' This early return leaves all three fields at Nothing, the same state as an
            ' unresolved question.
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            ' The parent fallback runs only when a parent exists and the question is still
            ' Nothing. For example, a window whose Screen group lacks Screen Option, or that has
            ' no Screen group at all, is searched through its parent. A window that holds the
            ' question in its own group never consults the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Screen_ScreenOption Is Nothing Then
                    ' The question field itself is handed to FindQuestion, while the local oGroup
                    ' takes the group argument. Group1_Screen is not updated from that search.
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
                End If
            End If
            ' The answer is read only after both lookup paths have run, so the snapshot comes from
            ' whichever window supplied the question.
            If Q2_Screen_ScreenOption IsNot Nothing Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Must be assigned before InitQuestions1, which reads oWindow. Reversing these two
            ' lines would make the Init method return early every time.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Same members and lookup as WNAIE241, declared as a separate type, so each one is edited on
    ''' its own.
    ''' </summary>
    Private Class WindowInfo_WNAIE478
        Public oWindow As AWindow

        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Screen_ScreenOption Is Nothing Then
                    ' Reached only when the window's own Screen group did not supply Screen Option
                    ' and a parent window exists.
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
                End If
            End If
            If Q2_Screen_ScreenOption IsNot Nothing Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Captures only the base product type, in text form. WNAIE826 is an exact copy.
    ''' </summary>
    Private Class WindowInfo_WNAIE815
        Public oWindow As AWindow

        ''' <summary>
        ''' Stays Nothing when the window is Nothing. Otherwise it holds the text of
        ''' BaseProductType, so tests on it are string comparisons, unlike the typed iBasePType kept
        ''' by WNAIE644.
        ''' </summary>
        Public sBasePType As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' This is the only Init step here, so construction amounts to one property read and
            ' one ToString call.
            InitOtherFields()
        End Sub

    End Class

    Private Class WindowInfo_WNAIE826
        Public oWindow As AWindow

        ''' <summary>
        ''' Nothing when the window is Nothing, otherwise the text form of the window's
        ''' BaseProductType.
        ''' </summary>
        Public sBasePType As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Combines the window's series ID with the same Screen Option lookup used by WNAIE241.
    ''' </summary>
    Private Class WindowInfo_WNAIE982
        Public oWindow As AWindow

        ''' <summary>
        ''' Stays at the Integer default of 0 when the window is Nothing. That case cannot be told
        ''' apart from a window whose SeriesID really is 0.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
                End If
            End If
            If Q2_Screen_ScreenOption IsNot Nothing Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields and InitQuestions1 write disjoint fields, so swapping them does not
            ' change the fields they set. Both still need oWindow assigned first.
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Adds the Unit Type questions Mulling Construction Method and Swing Orientation to the Screen
    ''' lookup, alongside fifteen CFNotSet and CF Boolean pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE242
        Public oWindow As AWindow

        ''' <summary>
        ''' Each CFNotSet field starts True and its CF partner starts at the Boolean default of
        ''' False. No method of this class assigns either one.
        ''' </summary>
        Public CFNotSet_A11I519Cf As Boolean = True
        Public CF_A11I519Cf As Boolean
        Public CFNotSet_A11I519Csa As Boolean = True
        Public CF_A11I519Csa As Boolean
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Csa As Boolean = True
        Public CF_A11I520Csa As Boolean
        Public CFNotSet_A11I520Cf As Boolean = True
        Public CF_A11I520Cf As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Cf As Boolean = True
        Public CF_A11I521Cf As Boolean
        Public CFNotSet_A11I521Csa As Boolean = True
        Public CF_A11I521Csa As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Csa As Boolean = True
        Public CF_A11I522Csa As Boolean
        Public CFNotSet_A11I522Cf As Boolean = True
        Public CF_A11I522Cf As Boolean
        Public CFNotSet_A11I546C1 As Boolean = True
        Public CF_A11I546C1 As Boolean
        Public CFNotSet_A11I546C2 As Boolean = True
        Public CF_A11I546C2 As Boolean
        Public CFNotSet_A11I546C3 As Boolean = True
        Public CF_A11I546C3 As Boolean

        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String
        ''' <summary>
        ''' Looked up independently of the Screen group, so a missing Unit Type group does not
        ''' affect Group1_Screen or its question.
        ''' </summary>
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_MullingConstructionMethod As Question
        Public QV4_UnitType_MullingConstructionMethodAnswer As String
        Public Q5_UnitType_SwingOrientation As Question
        Public QV5_UnitType_SwingOrientationAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
                End If
            End If
            If Q2_Screen_ScreenOption IsNot Nothing Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Follows the same steps as InitQuestions1, but for two questions in the Unit Type group.
        ''' Each question gets its own Nothing check before and after the parent search.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_MullingConstructionMethod = Group3_UnitType.Questions("Mulling Construction Method")
                Q5_UnitType_SwingOrientation = Group3_UnitType.Questions("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' One oGroup local serves both FindQuestion calls below and is not reset between
                ' them.
                Dim oGroup As QuestionGroup = Nothing
                ' Each question falls back separately, so one may come from the window's own group
                ' and the other from the parent. For example, if Unit Type holds Swing Orientation
                ' but not Mulling Construction Method, only the latter is searched through
                ' ParentWindow.
                If Q4_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup, Q4_UnitType_MullingConstructionMethod)
                End If
                If Q5_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oGroup, Q5_UnitType_SwingOrientation)
                End If
            End If
            ' Each answer is copied only when its own question was found, so one answer field can
            ' be set while the other stays Nothing.
            If Q4_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV4_UnitType_MullingConstructionMethodAnswer = Q4_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            If Q5_UnitType_SwingOrientation IsNot Nothing Then
                QV5_UnitType_SwingOrientationAnswer = Q5_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitQuestions1 and InitQuestions2 write separate fields, so their order changes the
            ' sequence of lookups but not which fields end up set.
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Holds only the window and one flag pair. No Init method runs, so construction just stores
    ''' the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE845
        Public oWindow As AWindow

        ''' <summary>
        ''' Starts True, with CF_IsThisASliderDoor at False, and this class never assigns either
        ''' one.
        ''' </summary>
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class

    ''' <summary>
    ''' Keeps both the product type and the base product type as typed ProductTypes values,
    ''' alongside the Screen Option lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIE644
        Public oWindow As AWindow

        ''' <summary>
        ''' Initializing with Nothing gives the type's default value, which both fields keep when
        ''' the window is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public iBasePType As ProductTypes = Nothing

        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Both type values come from the same window in one step. The base type is stored as
            ' is here, not as text the way WNAIE815 stores it.
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
                End If
            End If
            If Q2_Screen_ScreenOption IsNot Nothing Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Type capture runs before the question lookup. The two write disjoint fields, so
            ' neither depends on the other.
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Like WNAIE242, but it adds the product type, keeps Swing Orientation as its only Unit Type
    ''' question and has no A11I517C1 pair, which leaves fourteen flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE526
        Public oWindow As AWindow

        ''' <summary>
        ''' Default value until InitOtherFields copies the window's ProductType, and it stays at
        ''' that default when the window is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing

        ''' <summary>
        ''' As in WNAIE242, each flag starts True and its CF value starts False, with no assignment
        ''' anywhere in this class.
        ''' </summary>
        Public CFNotSet_A11I519Cf As Boolean = True
        Public CF_A11I519Cf As Boolean
        Public CFNotSet_A11I519Csa As Boolean = True
        Public CF_A11I519Csa As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Cf As Boolean = True
        Public CF_A11I520Cf As Boolean
        Public CFNotSet_A11I520Csa As Boolean = True
        Public CF_A11I520Csa As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Cf As Boolean = True
        Public CF_A11I521Cf As Boolean
        Public CFNotSet_A11I521Csa As Boolean = True
        Public CF_A11I521Csa As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Cf As Boolean = True
        Public CF_A11I522Cf As Boolean
        Public CFNotSet_A11I522Csa As Boolean = True
        Public CF_A11I522Csa As Boolean
        Public CFNotSet_A11I546C1 As Boolean = True
        Public CF_A11I546C1 As Boolean
        Public CFNotSet_A11I546C2 As Boolean = True
        Public CF_A11I546C2 As Boolean
        Public CFNotSet_A11I546C3 As Boolean = True
        Public CF_A11I546C3 As Boolean

        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String
        Public Group3_UnitType As QuestionGroup
        ''' <summary>
        ''' Numbered Q4 here, while Swing Orientation is Q5 in WNAIE242. The number in each field
        ''' name is a position within its own class, not an identifier shared across classes.
        ''' </summary>
        Public Q4_UnitType_SwingOrientation As Question
        Public QV4_UnitType_SwingOrientationAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Group1_Screen IsNot Nothing Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
                End If
            End If
            If Q2_Screen_ScreenOption IsNot Nothing Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_SwingOrientation = Group3_UnitType.Questions("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' The parent search covers Swing Orientation only, because this class reads no
                ' other Unit Type question.
                If Q4_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oGroup, Q4_UnitType_SwingOrientation)
                End If
            End If
            If Q4_UnitType_SwingOrientation IsNot Nothing Then
                QV4_UnitType_SwingOrientationAnswer = Q4_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The three Init calls fill disjoint fields, and each one relies on oWindow being
            ' assigned just above.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Reads a single Hardware question, Hardware Type, with the same window-first, then-parent
    ''' lookup used for Screen Option elsewhere.
    ''' </summary>
    Private Class WindowInfo_WNAIE670
        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    ' Searches the parent only for Hardware Type, and only when the window's own
                    ' Hardware group lacks it or is absent.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oGroup, Q2_Hardware_HardwareType)
                End If
            End If
            If Q2_Hardware_HardwareType IsNot Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Pairs the product type with five Hardware questions and eleven CFNotSet and CF flag pairs,
    ''' all set up by the constructor's two Init steps.
    ''' </summary>
    Private Class WindowInfo_WNAIE430
        Public oWindow As AWindow

        ''' <summary>
        ''' Left at its default when the window is Nothing, otherwise a copy of the window's
        ''' ProductType.
        ''' </summary>
        Public iPType As ProductTypes = Nothing

        ''' <summary>
        ''' The flags start True and the CF values False, and nothing in this class changes them.
        ''' </summary>
        Public CFNotSet_A11I519Crt As Boolean = True
        Public CF_A11I519Crt As Boolean
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I519Clt As Boolean = True
        Public CF_A11I519Clt As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Clt As Boolean = True
        Public CF_A11I520Clt As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Clt As Boolean = True
        Public CF_A11I521Clt As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Clt As Boolean = True
        Public CF_A11I522Clt As Boolean
        Public CFNotSet_AcI532Cstkw As Boolean = True
        Public CF_AcI532Cstkw As Boolean
        Public CFNotSet_AcI532Cwstk As Boolean = True
        Public CF_AcI532Cwstk As Boolean

        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_Level40SecurityPackage As Question
        Public QV2_Hardware_Level40SecurityPackageAnswer As String
        Public Q3_Hardware_StrikeOption As Question
        Public QV3_Hardware_StrikeOptionAnswer As String
        Public Q4_Hardware_HardwareType As Question
        Public QV4_Hardware_HardwareTypeAnswer As String
        Public Q5_Hardware_Deadboltdiameter As Question
        Public QV5_Hardware_DeadboltdiameterAnswer As String
        Public Q6_Hardware_BoreRequirements As Question
        Public QV6_Hardware_BoreRequirementsAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' A single group read supplies all five questions when the window's own Hardware group
            ' has them.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")
                Q3_Hardware_StrikeOption = Group1_Hardware.Questions("Strike Option")
                Q4_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
                Q5_Hardware_Deadboltdiameter = Group1_Hardware.Questions("Deadbolt diameter")
                Q6_Hardware_BoreRequirements = Group1_Hardware.Questions("Bore Requirements")
            End If
            ' Inside this block each of the five questions falls back on its own. For example, if
            ' the window's Hardware group holds only Hardware Type, the other four are looked up
            ' through ParentWindow.FindQuestion and Hardware Type is not.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_Level40SecurityPackage Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", oGroup, Q2_Hardware_Level40SecurityPackage)
                End If
                If Q3_Hardware_StrikeOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Strike Option", oGroup, Q3_Hardware_StrikeOption)
                End If
                If Q4_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oGroup, Q4_Hardware_HardwareType)
                End If
                If Q5_Hardware_Deadboltdiameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Deadbolt diameter", oGroup, Q5_Hardware_Deadboltdiameter)
                End If
                If Q6_Hardware_BoreRequirements Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", oGroup, Q6_Hardware_BoreRequirements)
                End If
            End If
            ' The answer reads run after every lookup and each is guarded separately, so an
            ' unresolved question leaves only its own answer field Nothing.
            If Q2_Hardware_Level40SecurityPackage IsNot Nothing Then
                QV2_Hardware_Level40SecurityPackageAnswer = Q2_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
            End If
            If Q3_Hardware_StrikeOption IsNot Nothing Then
                QV3_Hardware_StrikeOptionAnswer = Q3_Hardware_StrikeOption.CurrentAnswerBackendName
            End If
            If Q4_Hardware_HardwareType IsNot Nothing Then
                QV4_Hardware_HardwareTypeAnswer = Q4_Hardware_HardwareType.CurrentAnswerBackendName
            End If
            If Q5_Hardware_Deadboltdiameter IsNot Nothing Then
                QV5_Hardware_DeadboltdiameterAnswer = Q5_Hardware_Deadboltdiameter.CurrentAnswerBackendName
            End If
            If Q6_Hardware_BoreRequirements IsNot Nothing Then
                QV6_Hardware_BoreRequirementsAnswer = Q6_Hardware_BoreRequirements.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Type capture and the question lookup are independent, so either could run first
            ' without changing the fields they set.
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    Partial Private Class WindowInfo_WNAIE545
        ''' <summary>
        ''' Read by both Init methods below, which return early when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' These CF fields carry the same names as the flag values in WNAIE430 but have no CFNotSet
        ''' partners. They start at False, and no code here assigns them.
        ''' </summary>
        Public CF_A11I517C1 As Boolean
        Public CF_A11I519Clt As Boolean
        Public CF_A11I517C2 As Boolean
        Public CF_A11I520Clt As Boolean
        Public CF_A11I517C3 As Boolean
        Public CF_A11I521Clt As Boolean
        Public CF_A11I517C4 As Boolean
        Public CF_A11I522Clt As Boolean
        Public CF_A11I519Crt As Boolean
        Public CF_AcI532Cstkw As Boolean
        Public CF_AcI532Cwstk As Boolean

        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_Level40SecurityPackage As Question
        Public QV2_Hardware_Level40SecurityPackageAnswer As String
        Public Q3_Hardware_StrikeOption As Question
        Public QV3_Hardware_StrikeOptionAnswer As String
        Public Q4_Hardware_HardwareType As Question
        Public QV4_Hardware_HardwareTypeAnswer As String
        ''' <summary>
        ''' Here Bore Requirements is Q5 and Deadbolt diameter is Q6, the reverse of WNAIE430. Code
        ''' moved between the two classes must swap these field names.
        ''' </summary>
        Public Q5_Hardware_BoreRequirements As Question
        Public QV5_Hardware_BoreRequirementsAnswer As String
        Public Q6_Hardware_Deadboltdiameter As Question
        Public QV6_Hardware_DeadboltdiameterAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Copies the window's product type into iPType and reads nothing else from the window.
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Same lookup as in WNAIE430 for the same five Hardware questions, performed in this
            ' class's field order.
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")
                Q3_Hardware_StrikeOption = Group1_Hardware.Questions("Strike Option")
                Q4_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
                Q5_Hardware_BoreRequirements = Group1_Hardware.Questions("Bore Requirements")
                Q6_Hardware_Deadboltdiameter = Group1_Hardware.Questions("Deadbolt diameter")
            End If
            ' The parent search runs question by question, so only those missing from the window's
            ' own Hardware group are looked up there.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_Level40SecurityPackage Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", oGroup, Q2_Hardware_Level40SecurityPackage)
                End If
                If Q3_Hardware_StrikeOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Strike Option", oGroup, Q3_Hardware_StrikeOption)
                End If
                If Q4_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oGroup, Q4_Hardware_HardwareType)
                End If
                If Q5_Hardware_BoreRequirements Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", oGroup, Q5_Hardware_BoreRequirements)
                End If
                If Q6_Hardware_Deadboltdiameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Deadbolt diameter", oGroup, Q6_Hardware_Deadboltdiameter)
                End If
            End If
            ' Each answer snapshot is guarded by its own check, so any mix of resolved and
            ' unresolved questions leaves only the unresolved answers Nothing.
            If Q2_Hardware_Level40SecurityPackage IsNot Nothing Then
                QV2_Hardware_Level40SecurityPackageAnswer = Q2_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
            End If
            If Q3_Hardware_StrikeOption IsNot Nothing Then
                QV3_Hardware_StrikeOptionAnswer = Q3_Hardware_StrikeOption.CurrentAnswerBackendName
            End If
            If Q4_Hardware_HardwareType IsNot Nothing Then
                QV4_Hardware_HardwareTypeAnswer = Q4_Hardware_HardwareType.CurrentAnswerBackendName
            End If
            If Q5_Hardware_BoreRequirements IsNot Nothing Then
                QV5_Hardware_BoreRequirementsAnswer = Q5_Hardware_BoreRequirements.CurrentAnswerBackendName
            End If
            If Q6_Hardware_Deadboltdiameter IsNot Nothing Then
                QV6_Hardware_DeadboltdiameterAnswer = Q6_Hardware_Deadboltdiameter.CurrentAnswerBackendName
            End If
        End Sub

    End Class
End Class
