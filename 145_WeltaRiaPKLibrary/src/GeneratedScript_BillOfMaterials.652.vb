' Caches the window or grille-app data that bill-of-materials rules read, one small nested class
' per rule. The data is a series ID, the base product type as text, a grille-app GAI value, or
' named questions with their current backend answer names. Each constructor stores the object it
' wraps, then runs its Init methods in a fixed order. Every Init method returns at once when that
' object is Nothing, leaving fields at their defaults. Question lookups try the window's own group
' first, then the parent window's FindQuestion. Answer strings are read only after every lookup in
' a method, so answers found through the parent are kept too.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Window Class WindowInfo_WNAIE1137"
    Partial Private Class WindowInfo_WNAIE1137

        ''' <summary>
        ''' Builds the cache for one window: stores it, then runs InitOtherFields before
        ''' InitQuestions1. Both return early on a Nothing window, so passing Nothing gives an
        ''' instance with a series ID of 0 and every question and answer field Nothing, rather than
        ''' an exception.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Must be assigned before either Init call, since both read oWindow and do nothing
            ' when it is Nothing.
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Copies SeriesID once at construction. When the window is Nothing the field keeps its
        ''' default of 0, so a 0 here can mean either a missing window or a real series ID of 0.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Resolves three questions from the "Glass" group, then reads each one's current backend
        ''' answer name. The numbers in the field names run across groups and questions together:
        ''' Group1 is the group, Q2 to Q4 are its questions, and QV2 to QV4 are the matching
        ''' answers.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Keeps the later QuestionGroups and ParentWindow reads from running against a Nothing
            ' window.
            If oWindow Is Nothing Then Exit Sub
            ' The checks below treat a Nothing result as "this window has no such group".
            ' Group1_Glass records only this window's own group, so it stays Nothing even when the
            ' questions are later found through the parent.
            Me.Group1_Glass = oWindow.QuestionGroups("Glass")
            ' With no local group the question field stays Nothing, and that is what sends the
            ' next line to the parent window.
            If Group1_Glass IsNot Nothing Then
                Me.Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
            End If

            ' Parent fallback. It runs only when the local lookup gave nothing and a parent
            ' exists. The question field is passed as FindQuestion's fourth argument, and the
            ' answer step below checks it again afterwards. Example: a window without a "Glass"
            ' group whose parent has one can get Q2 from the parent while Group1_Glass stays
            ' Nothing.
            If Me.Q2_Glass_GlassType Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", Nothing, Me.Q2_Glass_GlassType)
            ' Same local lookup for the exterior panel question. The group check is repeated
            ' because Group1_Glass may be Nothing here.
            If Group1_Glass IsNot Nothing Then
                Me.Q3_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
            End If

            ' Parent fallback for the exterior panel question, under the same conditions as for
            ' Glass Type.
            If Me.Q3_Glass_ExteriorPanelGlassType Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", Nothing, Me.Q3_Glass_ExteriorPanelGlassType)
            If Group1_Glass IsNot Nothing Then
                Me.Q4_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
            End If

            ' Parent fallback for the interior panel question. With no parent window, both the
            ' field and its answer stay Nothing.
            If Me.Q4_Glass_InteriorPanelGlassType Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", Nothing, Me.Q4_Glass_InteriorPanelGlassType)
            ' Answers are read only after all three lookups, so questions supplied by the parent
            ' are included. Each QV field holds the backend name as it was at construction, and
            ' stays Nothing when its question was found nowhere.
            If Me.Q2_Glass_GlassType IsNot Nothing Then
                Me.QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Me.Q3_Glass_ExteriorPanelGlassType IsNot Nothing Then
                Me.QV3_Glass_ExteriorPanelGlassTypeAnswer = Q3_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Me.Q4_Glass_InteriorPanelGlassType IsNot Nothing Then
                Me.QV4_Glass_InteriorPanelGlassTypeAnswer = Q4_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Starts True for every new instance. Neither this flag nor the next is changed by the
        ''' constructor or its Init calls.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True

        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True

    End Class
#End Region 'Window Class WindowInfo_WNAIE1137

#Region "Window Class WindowInfo_WNAIE750"
    ''' <summary>
    ''' Holds only the window and its series ID, with a single Init step.
    ''' </summary>
    Private Class WindowInfo_WNAIE750

        Public oWindow As AWindow

        ''' <summary>
        ''' Stays 0 when the window passed in is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Stores the window first, because InitOtherFields reads it. A Nothing window gives an
        ''' instance with iSeriesID 0.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        ''' <summary>
        ''' Reads SeriesID once, so later changes on the window do not show in iSeriesID.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE750

#Region "Window Class WindowInfo_WNAIE983"
    ''' <summary>
    ''' Same shape as WindowInfo_WNAIE750: the window plus a series ID copied at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE983

        Public oWindow As AWindow

        ''' <summary>
        ''' Defaults to 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        ''' <summary>
        ''' Guarded copy of SeriesID. Without the guard, a Nothing window would fail on the property
        ''' read.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE983

#Region "Window Class WindowInfo_WNAIE777"
    ''' <summary>
    ''' Resolves four "Glass" questions, adding glazing method to the three used by
    ''' WindowInfo_WNAIE1137. The numbering therefore runs Group1, then Q2 to Q5, each with a QV
    ''' answer field.
    ''' </summary>
    Private Class WindowInfo_WNAIE777

        Public oWindow As AWindow

        Public iSeriesID As Integer

        ''' <summary>
        ''' Only this window's own group. It stays Nothing when the window lacks it, even if the
        ''' questions come from the parent.
        ''' </summary>
        Public Group1_Glass As QuestionGroup

        Public Q2_Glass_GlazingMethod As Question

        ''' <summary>
        ''' Stays Nothing unless Q2_Glass_GlazingMethod was found, either locally or through the
        ''' parent.
        ''' </summary>
        Public QV2_Glass_GlazingMethodAnswer As String

        Public Q3_Glass_ExteriorPanelGlassType As Question

        Public QV3_Glass_ExteriorPanelGlassTypeAnswer As String

        Public Q4_Glass_GlassType As Question

        Public QV4_Glass_GlassTypeAnswer As String

        Public Q5_Glass_InteriorPanelGlassType As Question

        Public QV5_Glass_InteriorPanelGlassTypeAnswer As String

        ''' <summary>
        ''' Runs InitOtherFields before InitQuestions1. Neither uses the other's results, and each
        ''' checks for a Nothing window on its own.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Looks up each of the four questions in turn, local group first and parent second, and
        ''' only then reads the answers.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' A missing "Glass" group leaves every local question lookup skipped, so all four go
            ' to the parent fallback if a parent exists.
            Me.Group1_Glass = oWindow.QuestionGroups("Glass")
            If Group1_Glass IsNot Nothing Then
                Me.Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            ' Runs only when the glazing method was not found locally and a parent window exists.
            ' The field is handed to FindQuestion and checked again in the answer step.
            If Me.Q2_Glass_GlazingMethod Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Nothing, Me.Q2_Glass_GlazingMethod)
            If Group1_Glass IsNot Nothing Then
                Me.Q3_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
            End If

            If Me.Q3_Glass_ExteriorPanelGlassType Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", Nothing, Me.Q3_Glass_ExteriorPanelGlassType)
            If Group1_Glass IsNot Nothing Then
                Me.Q4_Glass_GlassType = Group1_Glass.Questions("Glass Type")
            End If

            ' The generic "Glass Type" question gets the same fallback. Its number Q4 reflects its
            ' position in this class, not in WindowInfo_WNAIE1137, where the same question is Q2.
            If Me.Q4_Glass_GlassType Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", Nothing, Me.Q4_Glass_GlassType)
            If Group1_Glass IsNot Nothing Then
                Me.Q5_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
            End If

            If Me.Q5_Glass_InteriorPanelGlassType Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", Nothing, Me.Q5_Glass_InteriorPanelGlassType)
            ' Reading answers after every lookup ensures parent-supplied questions also fill their
            ' QV fields. An answer stays Nothing when its question is Nothing.
            If Me.Q2_Glass_GlazingMethod IsNot Nothing Then
                Me.QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
            If Me.Q3_Glass_ExteriorPanelGlassType IsNot Nothing Then
                Me.QV3_Glass_ExteriorPanelGlassTypeAnswer = Q3_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
            If Me.Q4_Glass_GlassType IsNot Nothing Then
                Me.QV4_Glass_GlassTypeAnswer = Q4_Glass_GlassType.CurrentAnswerBackendName
            End If
            If Me.Q5_Glass_InteriorPanelGlassType IsNot Nothing Then
                Me.QV5_Glass_InteriorPanelGlassTypeAnswer = Q5_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Starts True, while CF_DoesAssemblyNameContainInteriorRow below starts False. This
        ''' class's constructor and Init methods change neither.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True

        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

    End Class
#End Region 'Window Class WindowInfo_WNAIE777

#Region "GrilleApp Class GrilleAppInfo_WNAIE777"
    ''' <summary>
    ''' Wraps one grille app and caches its GAI value; it has no question lookups.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE777

        Public ga As AGrilleApp

        ''' <summary>
        ''' Stays 0 when ga is Nothing.
        ''' </summary>
        Public iGAI As Integer

        ''' <summary>
        ''' Stores the grille app before InitOtherFields reads it.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga

            InitOtherFields()

        End Sub

        ''' <summary>
        ''' Copies GAI once. The guard means a Nothing grille app yields iGAI 0 instead of an
        ''' exception.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            Me.iGAI = ga.GAI
        End Sub


    End Class
#End Region 'GrilleApp Class GrilleAppInfo_WNAIE777

#Region "GrilleApp Class GrilleAppInfo_WNAIE776"
    ''' <summary>
    ''' Same shape as GrilleAppInfo_WNAIE777: it stores the grille app and copies GAI into iGAI.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE776

        Public ga As AGrilleApp

        Public iGAI As Integer

        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga

            InitOtherFields()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing grille app leaves iGAI at its default of 0.
            If ga Is Nothing Then Exit Sub
            Me.iGAI = ga.GAI
        End Sub


    End Class
#End Region 'GrilleApp Class GrilleAppInfo_WNAIE776

#Region "Window Class WindowInfo_WNAIE825"
    ''' <summary>
    ''' Window plus series ID only, read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE825

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Skips the SeriesID read for a Nothing window, leaving iSeriesID at 0.
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE825

#Region "Window Class WindowInfo_WNAIE852"
    ''' <summary>
    ''' Caches only the "Footlock" question of the "Hardware" group and its answer. No series ID is
    ''' read, so there is no InitOtherFields step.
    ''' </summary>
    Private Class WindowInfo_WNAIE852

        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup

        Public Q2_Hardware_Footlock As Question

        Public QV2_Hardware_FootlockAnswer As String

        ''' <summary>
        ''' Stores the window, then resolves the question. A Nothing window leaves every field
        ''' Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' A Nothing result means this window has no "Hardware" group, and the question then
            ' comes only from the parent, if anywhere.
            Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Me.Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
            End If

            ' Parent fallback, taken only when the local lookup failed and a parent exists. The
            ' answer check below reads the field afterwards.
            If Me.Q2_Hardware_Footlock Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Nothing, Me.Q2_Hardware_Footlock)
            ' The answer is captured once. If Footlock was found nowhere,
            ' QV2_Hardware_FootlockAnswer stays Nothing.
            If Me.Q2_Hardware_Footlock IsNot Nothing Then
                Me.QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE852

#Region "Window Class WindowInfo_WNAIE912"
    ''' <summary>
    ''' Same Footlock lookup as WindowInfo_WNAIE852, kept as its own class.
    ''' </summary>
    Private Class WindowInfo_WNAIE912

        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup

        Public Q2_Hardware_Footlock As Question

        Public QV2_Hardware_FootlockAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Local group lookup, then parent fallback, then answer read, in that order. Reading the
        ''' answer earlier would miss a question found through the parent.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Me.Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
            End If

            If Me.Q2_Hardware_Footlock Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Nothing, Me.Q2_Hardware_Footlock)
            If Me.Q2_Hardware_Footlock IsNot Nothing Then
                Me.QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE912

#Region "Window Class WindowInfo_WNAIE846"
    ''' <summary>
    ''' Caches the "Lock Type" question of the "Hardware" group and its backend answer name.
    ''' </summary>
    Private Class WindowInfo_WNAIE846

        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup

        Public Q2_Hardware_LockType As Question

        Public QV2_Hardware_LockTypeAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Me.Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If

            ' Falls back to the parent only when the window's own group lacks "Lock Type" or the
            ' group itself is missing.
            If Me.Q2_Hardware_LockType Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Nothing, Me.Q2_Hardware_LockType)
            If Me.Q2_Hardware_LockType IsNot Nothing Then
                Me.QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE846

#Region "Window Class WindowInfo_WNAIE916"
    ''' <summary>
    ''' Caches the "Sash Lock" question of the "Hardware" group and its backend answer name.
    ''' </summary>
    Private Class WindowInfo_WNAIE916

        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup

        Public Q2_Hardware_SashLock As Question

        Public QV2_Hardware_SashLockAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Me.Q2_Hardware_SashLock = Group1_Hardware.Questions("Sash Lock")
            End If

            ' Parent fallback for Sash Lock. Without a parent window, both the question and its
            ' answer stay Nothing.
            If Me.Q2_Hardware_SashLock Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", Nothing, Me.Q2_Hardware_SashLock)
            If Me.Q2_Hardware_SashLock IsNot Nothing Then
                Me.QV2_Hardware_SashLockAnswer = Q2_Hardware_SashLock.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE916

#Region "Window Class WindowInfo_WNAIE851"
    ''' <summary>
    ''' Resolves questions from two groups, "Hardware" and "Unit Type", in two separate Init
    ''' methods. The numbering continues across both: Group1 and Q2, then Group3 and Q4.
    ''' </summary>
    Private Class WindowInfo_WNAIE851

        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup

        Public Q2_Hardware_SecurityBar As Question

        Public QV2_Hardware_SecurityBarAnswer As String

        Public Group3_UnitType As QuestionGroup

        Public Q4_UnitType_OperatingPanelExteriorView As Question

        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' InitQuestions1 runs before InitQuestions2, but the second uses none of the first's
        ''' results; each looks up its own group.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Me.Q2_Hardware_SecurityBar = Group1_Hardware.Questions("Security Bar")
            End If

            ' Security Bar falls back to the parent only when neither the window's "Hardware"
            ' group nor that group's question was found.
            If Me.Q2_Hardware_SecurityBar Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Nothing, Me.Q2_Hardware_SecurityBar)
            If Me.Q2_Hardware_SecurityBar IsNot Nothing Then
                Me.QV2_Hardware_SecurityBarAnswer = Q2_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Handles the "Unit Type" group independently, so a missing "Hardware" group does not stop
        ''' this lookup.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            ' Group3_UnitType holds only this window's group and stays Nothing when the question
            ' later comes from the parent.
            Me.Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Me.Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            ' The parent is searched by the same group and question names used locally, including
            ' the parenthesised question name.
            If Me.Q4_UnitType_OperatingPanelExteriorView Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Nothing, Me.Q4_UnitType_OperatingPanelExteriorView)
            ' Read after the fallback, so an answer from a parent-supplied question is still
            ' captured.
            If Me.Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                Me.QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE851

#Region "Window Class WindowInfo_WNAIE902"
    ''' <summary>
    ''' Caches the series ID and two questions from different groups: "Slider Panel Sets" under
    ''' "Unit Type" and "Complete Door" under "Frame".
    ''' </summary>
    Private Class WindowInfo_WNAIE902

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_UnitType As QuestionGroup

        Public Q2_UnitType_SliderPanelSets As Question

        Public QV2_UnitType_SliderPanelSetsAnswer As String

        Public Group3_Frame As QuestionGroup

        Public Q4_Frame_CompleteDoor As Question

        Public QV4_Frame_CompleteDoorAnswer As String

        ''' <summary>
        ''' Runs InitOtherFields, InitQuestions1 and InitQuestions2 in that order. All three guard
        ''' on a Nothing window, so that case leaves iSeriesID 0 and every question field Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Me.Q2_UnitType_SliderPanelSets = Group1_UnitType.Questions("Slider Panel Sets")
            End If

            ' Parent fallback for Slider Panel Sets, used when the local group or question is
            ' missing and a parent exists.
            If Me.Q2_UnitType_SliderPanelSets Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", Nothing, Me.Q2_UnitType_SliderPanelSets)
            If Me.Q2_UnitType_SliderPanelSets IsNot Nothing Then
                Me.QV2_UnitType_SliderPanelSetsAnswer = Q2_UnitType_SliderPanelSets.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves "Complete Door" from the "Frame" group, independently of the "Unit Type"
        ''' lookup.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Me.Q4_Frame_CompleteDoor = Group3_Frame.Questions("Complete Door")
            End If

            ' The parent search uses "Frame" and "Complete Door", the same names as the local
            ' lookup.
            If Me.Q4_Frame_CompleteDoor Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", Nothing, Me.Q4_Frame_CompleteDoor)
            If Me.Q4_Frame_CompleteDoor IsNot Nothing Then
                Me.QV4_Frame_CompleteDoorAnswer = Q4_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE902

#Region "Window Class WindowInfo_WNAIE900"
    ''' <summary>
    ''' Same fields and lookups as WindowInfo_WNAIE902, kept as its own class.
    ''' </summary>
    Private Class WindowInfo_WNAIE900

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_UnitType As QuestionGroup

        Public Q2_UnitType_SliderPanelSets As Question

        Public QV2_UnitType_SliderPanelSetsAnswer As String

        Public Group3_Frame As QuestionGroup

        Public Q4_Frame_CompleteDoor As Question

        Public QV4_Frame_CompleteDoorAnswer As String

        ''' <summary>
        ''' Same three-step construction as WindowInfo_WNAIE902. Each step returns early on a
        ''' Nothing window.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Me.Q2_UnitType_SliderPanelSets = Group1_UnitType.Questions("Slider Panel Sets")
            End If

            ' Falls back to the parent for Slider Panel Sets only when nothing was found locally.
            If Me.Q2_UnitType_SliderPanelSets Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Unit Type", "Slider Panel Sets", Nothing, Me.Q2_UnitType_SliderPanelSets)
            If Me.Q2_UnitType_SliderPanelSets IsNot Nothing Then
                Me.QV2_UnitType_SliderPanelSetsAnswer = Q2_UnitType_SliderPanelSets.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Me.Q4_Frame_CompleteDoor = Group3_Frame.Questions("Complete Door")
            End If

            ' Complete Door parent fallback. A window with no parent and no local "Frame" group
            ' leaves both Q4 and QV4 Nothing.
            If Me.Q4_Frame_CompleteDoor Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", Nothing, Me.Q4_Frame_CompleteDoor)
            If Me.Q4_Frame_CompleteDoor IsNot Nothing Then
                Me.QV4_Frame_CompleteDoorAnswer = Q4_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE900

#Region "Window Class WindowInfo_WNAIE906"
    ''' <summary>
    ''' Window plus series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIE906

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iSeriesID at 0.
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE906

#Region "Window Class WindowInfo_WNAIE834"
    ''' <summary>
    ''' Caches the window's base product type as text rather than a series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE834

        Public oWindow As AWindow

        Public sBasePType As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        ''' <summary>
        ''' ToString runs only for a non-Nothing window. Otherwise sBasePType stays Nothing, not an
        ''' empty string.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.sBasePType = oWindow.BaseProductType.ToString
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE834

#Region "Window Class WindowInfo_WNAIE880"
    ''' <summary>
    ''' Base product type as text, read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE880

        Public oWindow As AWindow

        Public sBasePType As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' The guard keeps ToString from being called through a Nothing window, leaving
            ' sBasePType Nothing.
            If oWindow Is Nothing Then Exit Sub
            Me.sBasePType = oWindow.BaseProductType.ToString
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE880

#Region "Window Class WindowInfo_WNAIE1038"
    ''' <summary>
    ''' Window plus series ID only.
    ''' </summary>
    Private Class WindowInfo_WNAIE1038

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iSeriesID at 0.
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE1038

#Region "Window Class WindowInfo_WNAIE632"
    ''' <summary>
    ''' Base product type as text, read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE632

        Public oWindow As AWindow

        Public sBasePType As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' sBasePType stays Nothing when the window is Nothing.
            If oWindow Is Nothing Then Exit Sub
            Me.sBasePType = oWindow.BaseProductType.ToString
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE632

#Region "Window Class WindowInfo_WNAIE789"
    ''' <summary>
    ''' Base product type as text, read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE789

        Public oWindow As AWindow

        Public sBasePType As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Guarded ToString call. A Nothing window leaves sBasePType Nothing.
            If oWindow Is Nothing Then Exit Sub
            Me.sBasePType = oWindow.BaseProductType.ToString
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE789

#Region "Window Class WindowInfo_WNAIE915"
    ''' <summary>
    ''' Caches the "Security Bar" question of the "Hardware" group and its answer. It uses the same
    ''' lookup as WindowInfo_WNAIE851, but without the "Unit Type" question.
    ''' </summary>
    Private Class WindowInfo_WNAIE915

        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup

        Public Q2_Hardware_SecurityBar As Question

        Public QV2_Hardware_SecurityBarAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Me.Q2_Hardware_SecurityBar = Group1_Hardware.Questions("Security Bar")
            End If

            ' Parent fallback for Security Bar, taken when the window's own group or question is
            ' missing and a parent exists.
            If Me.Q2_Hardware_SecurityBar Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Nothing, Me.Q2_Hardware_SecurityBar)
            If Me.Q2_Hardware_SecurityBar IsNot Nothing Then
                Me.QV2_Hardware_SecurityBarAnswer = Q2_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE915

#Region "Window Class WindowInfo_WNAIE914"
    ''' <summary>
    ''' Same Security Bar lookup as WindowInfo_WNAIE915, kept as its own class.
    ''' </summary>
    Private Class WindowInfo_WNAIE914

        Public oWindow As AWindow

        Public Group1_Hardware As QuestionGroup

        Public Q2_Hardware_SecurityBar As Question

        Public QV2_Hardware_SecurityBarAnswer As String

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Me.Q2_Hardware_SecurityBar = Group1_Hardware.Questions("Security Bar")
            End If

            ' A window with no parent and no local Security Bar question leaves both Q2 and QV2
            ' Nothing.
            If Me.Q2_Hardware_SecurityBar Is Nothing AndAlso oWindow.ParentWindow IsNot Nothing Then Call oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", Nothing, Me.Q2_Hardware_SecurityBar)
            If Me.Q2_Hardware_SecurityBar IsNot Nothing Then
                Me.QV2_Hardware_SecurityBarAnswer = Q2_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE914

#Region "Window Class WindowInfo_WNAIE885"
    Partial Private Class WindowInfo_WNAIE885

        ''' <summary>
        ''' Read by InitOtherFields, which does nothing while it is Nothing.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Stays 0 until InitOtherFields runs against a non-Nothing window.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Follows the same numbering as the other classes: Group1 for the group, Q2 and QV2 for
        ''' its question and answer.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup

        Public Q2_UnitType_OperatingPanelExteriorView As Question

        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Copies SeriesID into iSeriesID, leaving 0 when oWindow is Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
        End Sub

    End Class
#End Region 'Window Class WindowInfo_WNAIE885

End Class
