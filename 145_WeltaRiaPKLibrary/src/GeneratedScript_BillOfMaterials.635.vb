' Nested helper classes in the bill-of-materials script copy data out of a window or a grille
' application when they are constructed, so later script code can read plain fields instead of
' querying the model again. Each WindowInfo class stores its AWindow and copies the series ID. It
' then resolves the "Glazing Method" question of the "Glass" group, falling back to the parent
' window when the window itself has no such question, and caches that question's current backend
' answer name. Each GrilleAppInfo class stores its AGrilleApp and copies its GAI value. All reads
' happen once, in the constructor, so the fields reflect the model only as it was at construction
' time.
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Code"
    Partial Private Class WindowInfo_WNAIE251


        ''' <summary>
        ''' The window reference is stored before either init method runs because both read it. Each
        ''' init method returns early on a Nothing window, so passing Nothing gives an instance
        ''' whose derived fields keep their default values.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Starts True on every new instance, set by the field initializer before the constructor
        ''' body runs; the constructor itself never touches it.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True

        ''' <summary>
        ''' Lookup order is local first, parent second. The window's own "Glass" group is searched,
        ''' and the parent is asked only when that leaves the question unset and a parent window
        ''' exists.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            ' When the window has no "Glass" group, the question lookup below is skipped and the
            ' question field stays Nothing until the parent fallback.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            ' A window with no parent gets no fallback, so a question missing locally leaves both
            ' the question field and its cached answer at Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' g is a scratch variable for FindQuestion's group argument and is discarded when
                ' the block ends. Group1_Glass therefore holds only the local lookup result, which
                ' can be Nothing even when the question came from the parent.
                Dim g As QuestionGroup = Nothing
                ' The Nothing test stops a question found locally from being replaced by the
                ' parent's question.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            ' Only the backend name of the current answer is copied, and only once, so a later
            ' change of answer is not seen here. If the question is absent both locally and on the
            ' parent, the answer field stays Nothing rather than becoming an empty string.
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Wraps one grille application and keeps its GAI value as an integer field. Nine of the
    ''' fourteen WindowInfo variants in this class have a GrilleAppInfo partner with the same
    ''' suffix.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE251


        ''' <summary>
        ''' The reference is stored before InitOtherFields runs because that method reads it through
        ''' the field.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()

        End Sub

        ''' <summary>
        ''' Public, so script code can reach the grille application itself as well as the copied
        ''' iGAI.
        ''' </summary>
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the instance was built with Nothing, because InitOtherFields exits before
        ''' assigning it.
        ''' </summary>
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' The guard lets a Nothing argument through without failing on the GAI read.
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Same shape as the other WindowInfo variants: the constructor fills the series ID and the
    ''' glazing-method answer, and the public fields hold the results.
    ''' </summary>
    Private Class WindowInfo_WNAIE256


        ''' <summary>
        ''' InitOtherFields runs before InitQuestions1, but neither reads what the other writes, so
        ''' swapping them would not change which fields end up set.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        ''' <summary>
        ''' Assigned once by the constructor. Reassigning it later does not rerun the lookups, so
        ''' the derived fields would then describe the old window.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window's SeriesID; stays 0 for a Nothing window.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Initialized to True while its CF_ partner below starts at False; the constructor changes
        ''' neither.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Holds CurrentAnswerBackendName of the resolved question, or Nothing when no question was
        ''' found locally or on the parent.
        ''' </summary>
        Public QV2_Glass_GlazingMethodAnswer As String
        ''' <summary>
        ''' May refer to a question reached through the parent window rather than oWindow, when the
        ''' local lookup found none.
        ''' </summary>
        Public Q2_Glass_GlazingMethod As Question
        ''' <summary>
        ''' Only ever set from oWindow's own groups, never from the parent's.
        ''' </summary>
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                ' Worked case: the window has a "Glass" group without "Glazing Method" and the
                ' parent has it. Group1_Glass is then the local group, the question comes through
                ' the parent, and the answer below is the parent question's answer.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Grille-application partner of WindowInfo_WNAIE256. It holds only the application reference
    ''' and its GAI.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE256


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            ' Assigned first so that InitOtherFields sees the argument, not the field's default of
            ' Nothing.
            Me.ga = ga
            InitOtherFields()

        End Sub

        Public ga As AGrilleApp
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            ' A single read at construction; later changes to the application's GAI are not
            ' mirrored in iGAI.
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for this variant. Its question resolution uses the indexers QuestionGroups
    ''' and Questions, as most variants here do.
    ''' </summary>
    Private Class WindowInfo_WNAIE590


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' Runs after the series ID is copied; the two steps share only the guard on oWindow.
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        ''' <summary>
        ''' Default False alongside the True NotSet flag above; nothing in this constructor assigns
        ''' it.
        ''' </summary>
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Exits with all three question fields still Nothing when no window was supplied.
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                ' Reached only when the group exists, so an indexer call on Nothing never happens
                ' here.
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                ' The parent is consulted only for a missing question, not for a missing group
                ' alone; a local group without the question still triggers this call.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Grille partner for the 590 variant, with the same two fields and null guard as the other
    ''' GrilleAppInfo classes.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE590


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()

        End Sub

        Public ga As AGrilleApp
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            ' Reads GAI into a plain integer so callers need not go back to the application
            ' object.
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 253 variant. Fields are public and are filled in the constructor
    ''' only.
    ''' </summary>
    Private Class WindowInfo_WNAIE253


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' Question resolution depends on oWindow already being stored by the assignment two
            ' steps above.
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' SeriesID is read once; a Nothing window leaves iSeriesID at 0, which callers cannot
            ' tell apart from a real 0.
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                ' Only the parent one level up is asked here; whether FindQuestion looks further
                ' up is decided inside that call.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            ' Skipped when no question was resolved, so the answer field keeps its previous value,
            ' which is Nothing for a new instance.
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Grille partner for the 253 variant.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE253


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()

        End Sub

        Public ga As AGrilleApp
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            ' Example: an application whose GAI is 3 yields iGAI = 3; a Nothing application yields
            ' 0.
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 868 variant, built the same way as its siblings.
    ''' </summary>
    Private Class WindowInfo_WNAIE868


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' Called last, so the series ID is already set by the time the question lookups run,
            ' though they do not use it.
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                ' The local variable g exists only to fill FindQuestion's group parameter; its
                ' value is not kept.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Grille partner for the 868 variant.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE868


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()

        End Sub

        Public ga As AGrilleApp
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 252 variant.
    ''' </summary>
    Private Class WindowInfo_WNAIE252


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                ' Q2_Glass_GlazingMethod is passed directly as the question argument and is tested
                ' again on the next statement.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Grille partner for the 252 variant.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE252


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()

        End Sub

        Public ga As AGrilleApp
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 896 variant. No GrilleAppInfo class shares this suffix.
    ''' </summary>
    Private Class WindowInfo_WNAIE896


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                ' The group and question names passed here match the local lookup exactly, so the
                ' fallback looks for the same question on the parent.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 780 variant, which has no grille partner.
    ''' </summary>
    Private Class WindowInfo_WNAIE780


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copied before the question lookups; it is the only non-question value this class
            ' derives.
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 781 variant, which has no grille partner.
    ''' </summary>
    Private Class WindowInfo_WNAIE781


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            ' The answer's backend name is cached instead of the display text that
            ' CurrentAnswerBackendName's sibling properties might offer; callers compare against
            ' this field.
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 254 variant.
    ''' </summary>
    Private Class WindowInfo_WNAIE254


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            ' With a local question present, this reads the local answer even when the parent has
            ' a different one.
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Grille partner for the 254 variant.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE254


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()

        End Sub

        Public ga As AGrilleApp
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 255 variant.
    ''' </summary>
    Private Class WindowInfo_WNAIE255


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                ' Runs only under a non-Nothing parent, so a root window with the question missing
                ' ends with it unresolved.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Grille partner for the 255 variant.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE255


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()

        End Sub

        Public ga As AGrilleApp
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 870 variant.
    ''' </summary>
    Private Class WindowInfo_WNAIE870


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                ' After this call the question field is tested again, so a question set through
                ' the call is picked up for the answer cache.
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Grille partner for the 870 variant.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE870


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()

        End Sub

        Public ga As AGrilleApp
        Public iGAI As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub
            iGAI = ga.GAI
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 1044 variant, which has no grille partner.
    ''' </summary>
    Private Class WindowInfo_WNAIE1044


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            ' Uses the GetQuestionGroup and GetQuestion methods instead of the QuestionGroups and
            ' Questions indexers used by most other variants. The parent fallback and answer
            ' caching that follow are the same.
            Group1_Glass = oWindow.GetQuestionGroup("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.GetQuestion("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

#Region "Generated Code"
    ''' <summary>
    ''' Window snapshot for the 894 variant, which has no grille partner.
    ''' </summary>
    Private Class WindowInfo_WNAIE894


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q2_Glass_GlazingMethod As Question
        Public Group1_Glass As QuestionGroup
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub


            ' Like the 1044 variant, this looks up the group and question through GetQuestionGroup
            ' and GetQuestion rather than through the indexers.
            Group1_Glass = oWindow.GetQuestionGroup("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.GetQuestion("Glazing Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim g As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", g, Q2_Glass_GlazingMethod)
            End If
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

    End Class

#End Region

End Class
