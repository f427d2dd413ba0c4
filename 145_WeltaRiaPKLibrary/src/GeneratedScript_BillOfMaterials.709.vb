' Nested helper types cache, for one AWindow, the window facts and configurator answers that the
' bill-of-materials script reads. Each constructor stores the window, then calls InitOtherFields
' (where the type defines it) to copy product type, base product type, configuration or series ID,
' then calls InitQuestions1 to resolve named questions. Question lookup first searches the
' window's own question group, then asks the parent window for any question still unresolved, and
' finally copies each found question's CurrentAnswerBackendName into a matching string field.
' Several types also hold CFNotSet/CF flag pairs that start True and False, and their constructors
' leave those flags unchanged. A Nothing window leaves every field at its declared default.
Imports WeltaRia.PartsClassLibrary
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    Partial Private Class WindowInfo_WNAIV519


        '-- Initialize Product Type information
        Public iPType As ProductTypes = CType(0, ProductTypes)
        ''' <summary>
        ''' Zero cast to ProductTypes is the value that remains when no window is supplied, because
        ''' field initializers run before the constructor body and the init methods exit early on a
        ''' Nothing window.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        ''' <summary>
        ''' Stays 0 unless a non-Nothing window lets the configuration be copied from it.
        ''' </summary>
        Public iPConf As ProductConfigurations = 0



        ''' <summary>
        ''' Resolves the five Unit Type questions in three passes: the window's own group, a
        ''' per-question parent fallback, then answer capture. Each pass touches only questions that
        ''' earlier passes left unresolved, so a question found on the window itself is never
        ''' replaced by the parent's copy.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' The result is tested for Nothing before use, so a window without a Unit Type group
            ' still reaches the parent fallback below.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            ' When the group exists, each question is fetched by its display name; any question
            ' the group does not hold is left for the fallback.
            If Group1_UnitType Is Nothing = False Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                Q3_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
                Q4_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions("Configuration Operation / Venting")
                Q5_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                Q6_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            ' Each question still Nothing is looked up on the parent under the same group and
            ' question names. Example: if the window's own group held only Swing Orientation, four
            ' FindQuestion calls run and Q3 keeps the local question.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                ' The question field itself is passed as the last argument. The answer step below
                ' reads it only if it is non-Nothing after this call.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", Group, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Group, Q3_UnitType_SwingOrientation)
                If Q4_UnitType_ConfigurationOperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", Group, Q4_UnitType_ConfigurationOperationVenting)
                If Q5_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Group, Q5_UnitType_OperationVenting)
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Group, Q6_UnitType_DirectSetSideliteOptions)
            End If

            ' Answers are copied only for questions resolved by either route. A question found
            ' nowhere leaves its QV string at Nothing, so readers must allow for that. The value
            ' is read once here, so a later change of answer on the window shows up only if
            ' InitQuestions1 runs again.
            If Q2_UnitType_MullingConstructionMethod Is Nothing = False Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_SwingOrientation Is Nothing = False Then QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
            If Q4_UnitType_ConfigurationOperationVenting Is Nothing = False Then QV4_UnitType_ConfigurationOperationVentingAnswer = Q4_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
            If Q5_UnitType_OperationVenting Is Nothing = False Then QV5_UnitType_OperationVentingAnswer = Q5_UnitType_OperationVenting.CurrentAnswerBackendName
            If Q6_UnitType_DirectSetSideliteOptions Is Nothing = False Then QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The window must be stored before either init method runs. Both methods read oWindow and
        ''' return immediately while it is Nothing, so reversing the order would leave every cached
        ''' field at its default.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs before InitQuestions1, but the question lookup does not read
            ' any field that InitOtherFields sets.
            InitOtherFields()

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the product configuration and the five Unit Type answers for one window, and holds
    ''' one CFNotSet/CF flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIV520


        Public oWindow As AWindow

        '-- Initialize Product Type information
        Public iPConf As ProductConfigurations = 0


        ''' <summary>
        ''' The not-set marker starts True and the value starts False. The constructor leaves both
        ''' untouched, so right after construction they read True and False.
        ''' </summary>
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean


        ''' <summary>
        ''' Remains Nothing when the window has no Unit Type group. In that case the questions can
        ''' come only from the parent window.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup

        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        Public Q3_UnitType_SwingOrientation As Question
        Public QV3_UnitType_SwingOrientationAnswer As String

        Public Q4_UnitType_ConfigurationOperationVenting As Question
        Public QV4_UnitType_ConfigurationOperationVentingAnswer As String

        Public Q5_UnitType_OperationVenting As Question
        Public QV5_UnitType_OperationVentingAnswer As String

        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String


        ''' <summary>
        ''' Copies only ProductConfiguration; with no window, iPConf stays 0.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iPConf = oWindow.ProductConfiguration
        End Sub


        ''' <summary>
        ''' Same three-pass Unit Type lookup as the other types: local group, parent fallback for
        ''' each missing question, then the answer copy.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Group1_UnitType Is Nothing = False Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                Q3_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
                Q4_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions("Configuration Operation / Venting")
                Q5_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                Q6_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            ' The fallback requires a parent. For a window whose ParentWindow is Nothing, any
            ' question missing locally stays Nothing and its answer string stays Nothing.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                ' One Group local is shared by all five calls, and this method does not read it
                ' afterward; only the question fields matter.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", Group, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Group, Q3_UnitType_SwingOrientation)
                If Q4_UnitType_ConfigurationOperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", Group, Q4_UnitType_ConfigurationOperationVenting)
                If Q5_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Group, Q5_UnitType_OperationVenting)
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Group, Q6_UnitType_DirectSetSideliteOptions)
            End If

            ' Each guard is checked on its own, so a mix of local, parent-supplied and missing
            ' questions gives a matching mix of filled and Nothing answer strings.
            If Q2_UnitType_MullingConstructionMethod Is Nothing = False Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_SwingOrientation Is Nothing = False Then QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
            If Q4_UnitType_ConfigurationOperationVenting Is Nothing = False Then QV4_UnitType_ConfigurationOperationVentingAnswer = Q4_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
            If Q5_UnitType_OperationVenting Is Nothing = False Then QV5_UnitType_OperationVentingAnswer = Q5_UnitType_OperationVenting.CurrentAnswerBackendName
            If Q6_UnitType_DirectSetSideliteOptions Is Nothing = False Then QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window, copies the configuration, then resolves questions, in that fixed
        ''' order.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same Unit Type lookup as WindowInfo_WNAIV520, but it also captures the base product type,
    ''' and its flag pair carries a different suffix.
    ''' </summary>
    Private Class WindowInfo_WNAIV521


        Public oWindow As AWindow

        '-- Initialize Product Type information
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public iPConf As ProductConfigurations = 0


        ''' <summary>
        ''' Starts as True/False like the other pairs; no code in this type changes it.
        ''' </summary>
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean


        Public Group1_UnitType As QuestionGroup

        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        Public Q3_UnitType_SwingOrientation As Question
        Public QV3_UnitType_SwingOrientationAnswer As String

        Public Q4_UnitType_ConfigurationOperationVenting As Question
        Public QV4_UnitType_ConfigurationOperationVentingAnswer As String

        Public Q5_UnitType_OperationVenting As Question
        Public QV5_UnitType_OperationVentingAnswer As String

        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String


        ''' <summary>
        ''' Reads BaseProductType and ProductConfiguration from the window. Both are enum-typed, so
        ''' when the method exits early they keep the zero values from their initializers.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
            iPConf = oWindow.ProductConfiguration
        End Sub


        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Group1_UnitType Is Nothing = False Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                Q3_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
                Q4_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions("Configuration Operation / Venting")
                Q5_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                Q6_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            ' Fallback to the parent window for any Unit Type question that this window's own
            ' group did not supply.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", Group, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Group, Q3_UnitType_SwingOrientation)
                If Q4_UnitType_ConfigurationOperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", Group, Q4_UnitType_ConfigurationOperationVenting)
                If Q5_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Group, Q5_UnitType_OperationVenting)
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Group, Q6_UnitType_DirectSetSideliteOptions)
            End If

            ' Copies the backend answer names; unresolved questions leave their strings Nothing.
            If Q2_UnitType_MullingConstructionMethod Is Nothing = False Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_SwingOrientation Is Nothing = False Then QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
            If Q4_UnitType_ConfigurationOperationVenting Is Nothing = False Then QV4_UnitType_ConfigurationOperationVentingAnswer = Q4_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
            If Q5_UnitType_OperationVenting Is Nothing = False Then QV5_UnitType_OperationVentingAnswer = Q5_UnitType_OperationVenting.CurrentAnswerBackendName
            If Q6_UnitType_DirectSetSideliteOptions Is Nothing = False Then QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' The window is assigned before the init calls, which depend on it being non-Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNAIV521; only the flag pair's name differs.
    ''' </summary>
    Private Class WindowInfo_WNAIV522


        Public oWindow As AWindow

        '-- Initialize Product Type information
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public iPConf As ProductConfigurations = 0


        ''' <summary>
        ''' Not-set marker True and value False at construction.
        ''' </summary>
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean


        Public Group1_UnitType As QuestionGroup

        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        Public Q3_UnitType_SwingOrientation As Question
        Public QV3_UnitType_SwingOrientationAnswer As String

        Public Q4_UnitType_ConfigurationOperationVenting As Question
        Public QV4_UnitType_ConfigurationOperationVentingAnswer As String

        Public Q5_UnitType_OperationVenting As Question
        Public QV5_UnitType_OperationVentingAnswer As String

        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String


        ''' <summary>
        ''' Copies base product type and configuration; a Nothing window leaves both at zero.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iBasePType = oWindow.BaseProductType
            iPConf = oWindow.ProductConfiguration
        End Sub


        ''' <summary>
        ''' Resolves the Unit Type questions locally first, then from the parent, then captures
        ''' their answers.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Group1_UnitType Is Nothing = False Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                Q3_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
                Q4_UnitType_ConfigurationOperationVenting = Group1_UnitType.Questions("Configuration Operation / Venting")
                Q5_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
                Q6_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            ' Questions already found on this window are skipped here, so the parent is consulted
            ' only for gaps.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", Group, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_SwingOrientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Group, Q3_UnitType_SwingOrientation)
                If Q4_UnitType_ConfigurationOperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Configuration Operation / Venting", Group, Q4_UnitType_ConfigurationOperationVenting)
                If Q5_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", Group, Q5_UnitType_OperationVenting)
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Group, Q6_UnitType_DirectSetSideliteOptions)
            End If

            ' A question resolved through the parent yields the parent's current answer, not a
            ' value owned by this window.
            If Q2_UnitType_MullingConstructionMethod Is Nothing = False Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_SwingOrientation Is Nothing = False Then QV3_UnitType_SwingOrientationAnswer = Q3_UnitType_SwingOrientation.CurrentAnswerBackendName
            If Q4_UnitType_ConfigurationOperationVenting Is Nothing = False Then QV4_UnitType_ConfigurationOperationVentingAnswer = Q4_UnitType_ConfigurationOperationVenting.CurrentAnswerBackendName
            If Q5_UnitType_OperationVenting Is Nothing = False Then QV5_UnitType_OperationVentingAnswer = Q5_UnitType_OperationVenting.CurrentAnswerBackendName
            If Q6_UnitType_DirectSetSideliteOptions Is Nothing = False Then QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Window first, then other fields, then questions.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Carries only the window and two CFNotSet/CF flag pairs; it performs no product or question
    ''' lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIV456


        Public oWindow As AWindow


        ''' <summary>
        ''' Each pair starts with the not-set marker True and the value False, and the constructor
        ''' does not alter them.
        ''' </summary>
        Public CFNotSet_A11I519Cdr As Boolean = True
        Public CF_A11I519Cdr As Boolean

        Public CFNotSet_A11I519Csl As Boolean = True
        Public CF_A11I519Csl As Boolean


        ''' <summary>
        ''' Only stores the window and reads nothing from it, so passing Nothing raises no error
        ''' here.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as WindowInfo_WNAIV456, with its own pair suffixes.
    ''' </summary>
    Private Class WindowInfo_WNAIV457


        Public oWindow As AWindow


        ''' <summary>
        ''' Both pairs start True/False and keep those values through construction.
        ''' </summary>
        Public CFNotSet_A11I520Cdr As Boolean = True
        Public CF_A11I520Cdr As Boolean

        Public CFNotSet_A11I520Csl As Boolean = True
        Public CF_A11I520Csl As Boolean


        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Window reference plus two flag pairs, each pair starting True/False.
    ''' </summary>
    Private Class WindowInfo_WNAIV458


        Public oWindow As AWindow


        Public CFNotSet_A11I521Cdr As Boolean = True
        Public CF_A11I521Cdr As Boolean

        Public CFNotSet_A11I521Csl As Boolean = True
        Public CF_A11I521Csl As Boolean


        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Window reference plus two flag pairs with their own suffixes, each starting True/False.
    ''' </summary>
    Private Class WindowInfo_WNAIV459


        Public oWindow As AWindow


        Public CFNotSet_A11I522Cdr As Boolean = True
        Public CF_A11I522Cdr As Boolean

        Public CFNotSet_A11I522Csl As Boolean = True
        Public CF_A11I522Csl As Boolean


        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class

    ''' <summary>
    ''' Caches only the window's ProductType.
    ''' </summary>
    Private Class WindowInfo_WNAIV997


        Public oWindow As AWindow

        '-- Initialize Product Type information
        Public iPType As ProductTypes = CType(0, ProductTypes)


        ''' <summary>
        ''' With no window, iPType keeps the zero ProductTypes value from its initializer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iPType = oWindow.ProductType
        End Sub


        ''' <summary>
        ''' No question lookup in this type; construction ends after the product type is copied.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Hardware group and the Peep Location answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV213


        Public oWindow As AWindow


        Public Group1_Hardware As QuestionGroup

        Public Q2_Hardware_PeepLocation As Question
        Public QV2_Hardware_PeepLocationAnswer As String


        ''' <summary>
        ''' Single-question version of the lookup: the Hardware group on the window, then the
        ''' parent, then the answer copy.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group1_Hardware = oWindow.QuestionGroups("Hardware")

            If Group1_Hardware Is Nothing = False Then
                Q2_Hardware_PeepLocation = Group1_Hardware.Questions("Peep Location")
            End If

            ' Peep Location is requested from the parent only when the window's own Hardware group
            ' did not yield it.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                If Q2_Hardware_PeepLocation Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Peep Location", Group, Q2_Hardware_PeepLocation)
            End If

            ' QV2 stays Nothing if neither the window nor its parent supplies the question.
            If Q2_Hardware_PeepLocation Is Nothing = False Then QV2_Hardware_PeepLocationAnswer = Q2_Hardware_PeepLocation.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' This type has no InitOtherFields, so the constructor goes straight to question lookup
        ''' after storing the window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the product type and the Transom Frame Material answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV645


        Public oWindow As AWindow

        '-- Initialize Product Type information
        Public iPType As ProductTypes = CType(0, ProductTypes)


        ''' <summary>
        ''' Nothing when the window has no Frame group; the parent fallback still runs in that case.
        ''' </summary>
        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String


        ''' <summary>
        ''' Copies ProductType only; a Nothing window leaves it at zero.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iPType = oWindow.ProductType
        End Sub


        ''' <summary>
        ''' Looks up Transom Frame Material in the Frame group, falling back to the parent window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Group1_Frame Is Nothing = False Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If

            ' The parent is searched under the same "Frame" group name used locally.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", Group, Q2_Frame_TransomFrameMaterial)
            End If

            ' Captures the backend answer name only if a question object was found.
            If Q2_Frame_TransomFrameMaterial Is Nothing = False Then QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Product type is read before the question lookup, though neither step depends on the
        ''' other.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches the Frame group and the Polyflex Strip answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV696


        Public oWindow As AWindow


        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_PolyflexStrip As Question
        Public QV2_Frame_PolyflexStripAnswer As String


        ''' <summary>
        ''' Three passes as elsewhere: local group, parent fallback, answer copy.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Group1_Frame Is Nothing = False Then
                Q2_Frame_PolyflexStrip = Group1_Frame.Questions("Polyflex Strip")
            End If

            ' The parent lookup runs only when a parent exists and the local search came back
            ' empty.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                If Q2_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", Group, Q2_Frame_PolyflexStrip)
            End If

            ' Without a resolved question the answer string remains Nothing.
            If Q2_Frame_PolyflexStrip Is Nothing = False Then QV2_Frame_PolyflexStripAnswer = Q2_Frame_PolyflexStrip.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Stores the window, then resolves the question; there are no other fields to initialise.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Caches two Frame answers, Sill Type and Weatherstrip, for one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV697


        Public oWindow As AWindow


        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        Public Q3_Frame_Weatherstrip As Question
        Public QV3_Frame_WeatherstripAnswer As String


        ''' <summary>
        ''' Both questions are resolved independently, so one can come from this window and the
        ''' other from the parent.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Group1_Frame Is Nothing = False Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
                Q3_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
            End If

            ' Example: if the window's Frame group holds Sill Type but not Weatherstrip, only the
            ' Weatherstrip call below runs.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                ' Skipped when the local group already supplied Sill Type.
                If Q2_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", Group, Q2_Frame_SillType)
                If Q3_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", Group, Q3_Frame_Weatherstrip)
            End If

            ' Each answer is copied only for its own resolved question.
            If Q2_Frame_SillType Is Nothing = False Then QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            If Q3_Frame_Weatherstrip Is Nothing = False Then QV3_Frame_WeatherstripAnswer = Q3_Frame_Weatherstrip.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Window first, then the two-question lookup.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV673


        Public oWindow As AWindow


        ''' <summary>
        ''' Integer series identifier; it remains 0 when no window is available to copy from.
        ''' </summary>
        Public iSeriesID As Integer


        ''' <summary>
        ''' Standalone Boolean flags without not-set partners; they read False until something
        ''' assigns them.
        ''' </summary>
        Public CF_AcI532Cstkw As Boolean
        Public CF_AcI532Cwhng As Boolean
        Public CF_AcI532Chngw As Boolean
        Public CF_AcI532Cwfx As Boolean
        Public CF_AcI532Cfxw As Boolean
        Public CF_AcI532Cwstk As Boolean
        Public CF_AcI532Cwds As Boolean
        Public CF_AcI532Cdsw As Boolean

        ''' <summary>
        ''' Also False until assigned.
        ''' </summary>
        Public CF_AcI674Cas As Boolean


        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_Weatherstrip As Question
        Public QV2_Frame_WeatherstripAnswer As String


        ''' <summary>
        ''' Copies SeriesID only; it returns at once on a Nothing window.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID
        End Sub


        ''' <summary>
        ''' Resolves the Frame group's Weatherstrip question locally, then through the parent, then
        ''' captures its answer.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Group1_Frame Is Nothing = False Then
                Q2_Frame_Weatherstrip = Group1_Frame.Questions("Weatherstrip")
            End If

            ' Fallback to the parent window under the same group and question names.
            If oWindow.ParentWindow Is Nothing = False Then
                Dim Group As QuestionGroup = Nothing
                If Q2_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", Group, Q2_Frame_Weatherstrip)
            End If

            ' QV2 is filled only when a Weatherstrip question was found by either route.
            If Q2_Frame_Weatherstrip Is Nothing = False Then QV2_Frame_WeatherstripAnswer = Q2_Frame_Weatherstrip.CurrentAnswerBackendName
        End Sub
    End Class

End Class
