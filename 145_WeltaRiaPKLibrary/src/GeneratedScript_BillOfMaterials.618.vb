' Declares nested helper classes of GeneratedScript_BillOfMaterials. Each class is built around a
' window or a grille app and copies selected values into public fields for later reads. The
' WindowInfo classes look up a question group by name on their window and take questions from it.
' Any question still unresolved is then searched for through the parent window's FindQuestion, and
' each question that was found has its CurrentAnswerBackendName stored as a string. The
' GrilleAppInfo classes keep their grille app and copy its GAI value. All work runs in
' constructors, which must assign the window or app before the init routines read it, so the
' stored answers are a snapshot taken at construction time.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Parapoint
Imports System.Windows.Forms
Imports ZALDETIA.Forms
Imports System
Imports System.Drawing
Imports ZALDETIA.Framework
Imports System.IO
Imports ZALDETIA.Language
Imports ZALDETIA.DataObjects
Imports ZALDETIA.BusinessObjects
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Config File Information"
#Region "WindowInfo Class for WNAE188 - Appended From PK1.591"

        Partial Private Class WindowInfo_WNAE188

            ''' <summary>
            ''' Both flags of this pair start as True, and the constructor below leaves them
            ''' unchanged, so they stay True until code holding the instance writes them.
            ''' </summary>
            Public CFNotSet_A178I755Cgto As Boolean = True
            Public CFNotSet_A178I755Cmto As Boolean = True

            ''' <summary>
            ''' The constructor stores the window and then resolves questions in a single pass, so
            ''' an instance is fully populated as soon as it is created.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal oWindow As WeltaRia.AWindow)
                ' The window must be stored before InitQuestions1 runs, because that routine reads
                ' oWindow; swapping the two lines would make it see Nothing.
                Me.oWindow = oWindow
                InitQuestions1()
            End Sub

        End Class ' WindowInfo_WNAE188

        ''' <summary>
        ''' Wraps one grille app and caches its GAI value in a plain integer field, so readers need
        ''' not go back to the app object.
        ''' </summary>
        Private Class GrilleAppInfo_WNAE188

            ''' <summary>
            ''' Holds the app passed to the constructor; it may be Nothing, and every reader of this
            ''' field must allow for that.
            ''' </summary>
            Public ga As WeltaRia.AGrilleApp
            ''' <summary>
            ''' Copy of ga.GAI taken once at construction. If ga is Nothing it keeps the Integer
            ''' default 0, which cannot be told apart from an app whose GAI really is 0.
            ''' </summary>
            Public iGAI As Integer

            ''' <summary>
            ''' Fills iGAI from the stored app. Because this runs only from the constructor, a later
            ''' change to the app's GAI is not reflected here.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Private Sub InitOtherFields()
                ' This guard covers a Nothing app; without it, reading ga.GAI would throw a
                ' NullReferenceException.
                If ga Is Nothing Then Exit Sub
                iGAI = ga.GAI
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
                Me.ga = ga
                ' Runs after Me.ga is assigned, because InitOtherFields reads that field.
                InitOtherFields()
            End Sub

        End Class ' GrilleAppInfo_WNAE188

#End Region

#Region "WindowInfo Class for WNAE189 - Appended From PK20.591"

        ''' <summary>
        ''' Caches three questions from the "Glass" group, in the order Glass Type, Glazing Method,
        ''' Exterior Panel Glass Type, together with their backend answer names for one window.
        ''' </summary>
        Private Class WindowInfo_WNAE189

            ''' <summary>
            ''' The window this snapshot was built from, set only by the constructor; it is Nothing
            ''' if the caller passed Nothing.
            ''' </summary>
            Public oWindow As WeltaRia.AWindow
            ''' <summary>
            ''' Each NotSet flag starts as True and its paired CF value starts as False (the Boolean
            ''' default). Nothing in this class changes either of them.
            ''' </summary>
            Public CFNotSet_A179I755Cgto As Boolean = True
            Public CF_A179I755Cgto As Boolean
            Public CFNotSet_A179I755Cmto As Boolean = True
            Public CF_A179I755Cmto As Boolean

            ''' <summary>
            ''' Stays Nothing when the window has no "Glass" group; the questions may still be found
            ''' through the parent window.
            ''' </summary>
            Public Group1_Glass As WeltaRia.QuestionGroup
            Public Q2_Glass_GlassType As WeltaRia.Question
            ''' <summary>
            ''' Holds the answer's backend name as read at construction time, or Nothing if the
            ''' question was never found. This string does not follow later answer edits.
            ''' </summary>
            Public QV2_Glass_GlassTypeAnswer As String
            Public Q3_Glass_GlazingMethod As WeltaRia.Question
            Public QV3_Glass_GlazingMethodAnswer As String
            Public Q4_Glass_ExteriorPanelGlassType As WeltaRia.Question
            Public QV4_Glass_ExteriorPanelGlassTypeAnswer As String

            ''' <summary>
            ''' Resolves the questions in three stages: a direct lookup in the window's own group, a
            ''' fallback search through the parent window for each question still missing, and
            ''' finally a copy of each found question's current backend answer name.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions1()
                ' With no window the routine stops here, leaving every group, question and answer
                ' field as Nothing.
                If oWindow Is Nothing Then Exit Sub
                ' The group is looked up by its exact display name. If the name is changed here,
                ' it must also be changed in the fallback calls below, which repeat it.
                Group1_Glass = oWindow.QuestionGroups("Glass")
                If Group1_Glass IsNot Nothing Then
                    Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                    Q3_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                    Q4_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                End If
                ' The fallback only applies when a parent window exists. For a top-level window, a
                ' question missing from its own group stays Nothing.
                If oWindow.ParentWindow IsNot Nothing Then
                    ' Scratch variable handed to every FindQuestion call in this block and not
                    ' read afterwards. Only the question argument matters to this class.
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    ' Each question is searched for separately, so a group that lacks just one
                    ' question sends only that question to the parent. For example, if "Glazing
                    ' Method" alone is missing, only the second call runs.
                    If Q2_Glass_GlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", a, Q2_Glass_GlassType)
                    End If
                    If Q3_Glass_GlazingMethod Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", a, Q3_Glass_GlazingMethod)
                    End If
                    If Q4_Glass_ExteriorPanelGlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", a, Q4_Glass_ExteriorPanelGlassType)
                    End If
                End If
                ' Answers are read only after both lookup stages have finished, so a question
                ' found through the parent still gets its answer copied.
                If Q2_Glass_GlassType IsNot Nothing Then
                    QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
                End If
                If Q3_Glass_GlazingMethod IsNot Nothing Then
                    QV3_Glass_GlazingMethodAnswer = Q3_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
                If Q4_Glass_ExteriorPanelGlassType IsNot Nothing Then
                    QV4_Glass_ExteriorPanelGlassTypeAnswer = Q4_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
                End If
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal oWindow As WeltaRia.AWindow)
                Me.oWindow = oWindow
                ' Builds the cache in one call. To refresh the answers after edits, a new instance
                ' must be created.
                InitQuestions1()
            End Sub

        End Class ' WindowInfo_WNAE189

        ''' <summary>
        ''' Same shape as the other GrilleAppInfo classes: it stores the app, and iGAI stays 0 when
        ''' the app is Nothing.
        ''' </summary>
        Private Class GrilleAppInfo_WNAE189

            Public ga As WeltaRia.AGrilleApp
            Public iGAI As Integer

            <WeltaRia.JitInPKCaching>
            Private Sub InitOtherFields()
                If ga Is Nothing Then Exit Sub
                iGAI = ga.GAI
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
                Me.ga = ga
                InitOtherFields()
            End Sub

        End Class ' GrilleAppInfo_WNAE189

#End Region

#Region "WindowInfo Class for WNAE191 - Appended From PK30.591"

        ''' <summary>
        ''' Like the window class above, but its second and third questions are Interior Panel Glass
        ''' Type and Glazing Method. The Q/QV numbering follows that order, so QV3 here holds a
        ''' different answer than QV3 in the exterior-panel classes.
        ''' </summary>
        Private Class WindowInfo_WNAE191

            Public oWindow As WeltaRia.AWindow
            Public CFNotSet_A180I755Cgto As Boolean = True
            Public CF_A180I755Cgto As Boolean
            Public CFNotSet_A180I755Cmto As Boolean = True
            Public CF_A180I755Cmto As Boolean

            Public Group1_Glass As WeltaRia.QuestionGroup
            Public Q2_Glass_GlassType As WeltaRia.Question
            Public QV2_Glass_GlassTypeAnswer As String
            ''' <summary>
            ''' Filled from the window's own "Glass" group when present, and otherwise from the
            ''' parent window's search.
            ''' </summary>
            Public Q3_Glass_InteriorPanelGlassType As WeltaRia.Question
            Public QV3_Glass_InteriorPanelGlassTypeAnswer As String
            Public Q4_Glass_GlazingMethod As WeltaRia.Question
            Public QV4_Glass_GlazingMethodAnswer As String

            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions1()
                If oWindow Is Nothing Then Exit Sub
                Group1_Glass = oWindow.QuestionGroups("Glass")
                If Group1_Glass IsNot Nothing Then
                    Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                    ' The question names are exact lookup keys and must stay identical to the
                    ' strings in the matching FindQuestion calls below.
                    Q3_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
                    Q4_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                End If
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q2_Glass_GlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", a, Q2_Glass_GlassType)
                    End If
                    ' The parent window is searched only when the direct lookup left this question
                    ' as Nothing. A question found on the window itself is never replaced by the
                    ' parent's copy.
                    If Q3_Glass_InteriorPanelGlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", a, Q3_Glass_InteriorPanelGlassType)
                    End If
                    If Q4_Glass_GlazingMethod Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", a, Q4_Glass_GlazingMethod)
                    End If
                End If
                ' If a question was found in neither place, its answer string keeps its default of
                ' Nothing, not an empty string.
                If Q2_Glass_GlassType IsNot Nothing Then
                    QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
                End If
                If Q3_Glass_InteriorPanelGlassType IsNot Nothing Then
                    QV3_Glass_InteriorPanelGlassTypeAnswer = Q3_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
                End If
                If Q4_Glass_GlazingMethod IsNot Nothing Then
                    QV4_Glass_GlazingMethodAnswer = Q4_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal oWindow As WeltaRia.AWindow)
                Me.oWindow = oWindow
                InitQuestions1()
            End Sub

        End Class ' WindowInfo_WNAE191

        ''' <summary>
        ''' Cached GAI for one grille app. It stays 0 when the app is Nothing, because the init
        ''' routine returns before reading GAI.
        ''' </summary>
        Private Class GrilleAppInfo_WNAE191

            Public ga As WeltaRia.AGrilleApp
            Public iGAI As Integer

            <WeltaRia.JitInPKCaching>
            Private Sub InitOtherFields()
                If ga Is Nothing Then Exit Sub
                iGAI = ga.GAI
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
                Me.ga = ga
                InitOtherFields()
            End Sub

        End Class ' GrilleAppInfo_WNAE191

#End Region

#Region "WindowInfo Class for WNAE190 - Appended From PK40.591"

        ''' <summary>
        ''' Resolves the same three Glass questions, in the same order, as the exterior-panel window
        ''' classes above, with its own pair of flag fields.
        ''' </summary>
        Private Class WindowInfo_WNAE190

            Public oWindow As WeltaRia.AWindow
            Public CFNotSet_A181I755Cgto As Boolean = True
            Public CF_A181I755Cgto As Boolean
            Public CFNotSet_A181I755Cmto As Boolean = True
            Public CF_A181I755Cmto As Boolean

            ''' <summary>
            ''' Stays Nothing if the window has no group with this name; the questions may then come
            ''' entirely from the parent window.
            ''' </summary>
            Public Group1_Glass As WeltaRia.QuestionGroup
            Public Q2_Glass_GlassType As WeltaRia.Question
            Public QV2_Glass_GlassTypeAnswer As String
            Public Q3_Glass_GlazingMethod As WeltaRia.Question
            Public QV3_Glass_GlazingMethodAnswer As String
            Public Q4_Glass_ExteriorPanelGlassType As WeltaRia.Question
            Public QV4_Glass_ExteriorPanelGlassTypeAnswer As String

            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions1()
                If oWindow Is Nothing Then Exit Sub
                Group1_Glass = oWindow.QuestionGroups("Glass")
                If Group1_Glass IsNot Nothing Then
                    Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                    Q3_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                    Q4_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                End If
                ' The parent window is read again here rather than cached, so this routine sees
                ' whatever parent the window has at construction time.
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q2_Glass_GlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", a, Q2_Glass_GlassType)
                    End If
                    If Q3_Glass_GlazingMethod Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", a, Q3_Glass_GlazingMethod)
                    End If
                    If Q4_Glass_ExteriorPanelGlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", a, Q4_Glass_ExteriorPanelGlassType)
                    End If
                End If
                If Q2_Glass_GlassType IsNot Nothing Then
                    QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
                End If
                If Q3_Glass_GlazingMethod IsNot Nothing Then
                    QV3_Glass_GlazingMethodAnswer = Q3_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
                If Q4_Glass_ExteriorPanelGlassType IsNot Nothing Then
                    QV4_Glass_ExteriorPanelGlassTypeAnswer = Q4_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
                End If
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal oWindow As WeltaRia.AWindow)
                Me.oWindow = oWindow
                InitQuestions1()
            End Sub

        End Class ' WindowInfo_WNAE190

        ''' <summary>
        ''' Keeps the app and its GAI value. Construction is the only place where iGAI is set.
        ''' </summary>
        Private Class GrilleAppInfo_WNAE190

            Public ga As WeltaRia.AGrilleApp
            Public iGAI As Integer

            <WeltaRia.JitInPKCaching>
            Private Sub InitOtherFields()
                If ga Is Nothing Then Exit Sub
                iGAI = ga.GAI
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
                Me.ga = ga
                InitOtherFields()
            End Sub

        End Class ' GrilleAppInfo_WNAE190

#End Region

#Region "WindowInfo Class for WNAE192 - Appended From PK100.591"

        ''' <summary>
        ''' Interior-panel variant that matches the layout of the earlier interior-panel class, with
        ''' its own flag fields.
        ''' </summary>
        Private Class WindowInfo_WNAE192

            Public oWindow As WeltaRia.AWindow
            Public CFNotSet_A182I755Cgto As Boolean = True
            Public CF_A182I755Cgto As Boolean
            Public CFNotSet_A182I755Cmto As Boolean = True
            Public CF_A182I755Cmto As Boolean

            Public Group1_Glass As WeltaRia.QuestionGroup
            Public Q2_Glass_GlassType As WeltaRia.Question
            Public QV2_Glass_GlassTypeAnswer As String
            Public Q3_Glass_InteriorPanelGlassType As WeltaRia.Question
            Public QV3_Glass_InteriorPanelGlassTypeAnswer As String
            Public Q4_Glass_GlazingMethod As WeltaRia.Question
            Public QV4_Glass_GlazingMethodAnswer As String

            ''' <summary>
            ''' Every lookup runs once, in a fixed order: group, then questions, then the parent
            ''' fallback, then the answers. The answer copy must come last, or questions supplied by
            ''' the parent would have no answer stored.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions1()
                If oWindow Is Nothing Then Exit Sub
                Group1_Glass = oWindow.QuestionGroups("Glass")
                If Group1_Glass IsNot Nothing Then
                    Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                    Q3_Glass_InteriorPanelGlassType = Group1_Glass.Questions("Interior Panel Glass Type")
                    Q4_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                End If
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q2_Glass_GlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", a, Q2_Glass_GlassType)
                    End If
                    If Q3_Glass_InteriorPanelGlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", a, Q3_Glass_InteriorPanelGlassType)
                    End If
                    If Q4_Glass_GlazingMethod Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", a, Q4_Glass_GlazingMethod)
                    End If
                End If
                If Q2_Glass_GlassType IsNot Nothing Then
                    QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
                End If
                If Q3_Glass_InteriorPanelGlassType IsNot Nothing Then
                    QV3_Glass_InteriorPanelGlassTypeAnswer = Q3_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
                End If
                If Q4_Glass_GlazingMethod IsNot Nothing Then
                    QV4_Glass_GlazingMethodAnswer = Q4_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal oWindow As WeltaRia.AWindow)
                Me.oWindow = oWindow
                InitQuestions1()
            End Sub

        End Class ' WindowInfo_WNAE192

        ''' <summary>
        ''' Same pattern as the other GrilleAppInfo classes. A Nothing app leaves both fields at
        ''' their defaults, Nothing and 0.
        ''' </summary>
        Private Class GrilleAppInfo_WNAE192

            Public ga As WeltaRia.AGrilleApp
            Public iGAI As Integer

            <WeltaRia.JitInPKCaching>
            Private Sub InitOtherFields()
                If ga Is Nothing Then Exit Sub
                iGAI = ga.GAI
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
                Me.ga = ga
                InitOtherFields()
            End Sub

        End Class ' GrilleAppInfo_WNAE192

#End Region

#Region "WindowInfo Class for WNAE169 - Appended From PK260.591"

        ''' <summary>
        ''' Gathers the window's series ID plus questions from three groups (Glass, Unit Type and
        ''' Required Panels), each handled by its own init routine. The constructor runs all of
        ''' them.
        ''' </summary>
        Private Class WindowInfo_WNAE169

            Public oWindow As WeltaRia.AWindow

            ''' <summary>
            ''' Copied from oWindow.SeriesID at construction. It is 0 when no window was given.
            ''' </summary>
            Public iSeriesID As Integer

            Public Group1_Glass As WeltaRia.QuestionGroup
            Public Q2_Glass_GlazingMethod As WeltaRia.Question
            Public QV2_Glass_GlazingMethodAnswer As String

            Public Group3_UnitType As WeltaRia.QuestionGroup
            Public Q4_UnitType_UnitType As WeltaRia.Question
            Public QV4_UnitType_UnitTypeAnswer As String
            Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As WeltaRia.Question
            Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

            Public Group6_RequiredPanels As WeltaRia.QuestionGroup
            Public Q7_RequiredPanels_LeftPanelInteriorRow As WeltaRia.Question
            Public QV7_RequiredPanels_LeftPanelInteriorRowAnswer As String

            ''' <summary>
            ''' Fills the non-question fields. It has its own guard against a Nothing window, so it
            ''' can run before or after the question routines.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Private Sub InitOtherFields()
                If oWindow Is Nothing Then Exit Sub
                iSeriesID = oWindow.SeriesID
            End Sub

            ''' <summary>
            ''' Resolves only Glazing Method from the Glass group, using the same
            ''' own-group-then-parent lookup as the other classes.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions1()
                If oWindow Is Nothing Then Exit Sub
                Group1_Glass = oWindow.QuestionGroups("Glass")
                If Group1_Glass IsNot Nothing Then
                    Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                End If
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q2_Glass_GlazingMethod Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", a, Q2_Glass_GlazingMethod)
                    End If
                End If
                If Q2_Glass_GlazingMethod IsNot Nothing Then
                    QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
            End Sub

            ''' <summary>
            ''' Handles the Unit Type group, whose group name and first question name are the same
            ''' string. Each use of that string is a separate lookup key.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions2()
                If oWindow Is Nothing Then Exit Sub
                Group3_UnitType = oWindow.QuestionGroups("Unit Type")
                If Group3_UnitType IsNot Nothing Then
                    Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
                    ' This key contains two spaces before the parenthesis. The same spacing
                    ' appears in the parent fallback, and collapsing it in either place changes
                    ' the key that is passed.
                    Q5_UnitType_ShowAdditionalOptionsInternalOnly = Group3_UnitType.Questions("Show Additional Options  (Internal Only)")
                End If
                ' Each group routine declares its own scratch variable and repeats the parent
                ' check, so the routines do not depend on one another's results.
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q4_UnitType_UnitType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", a, Q4_UnitType_UnitType)
                    End If
                    If Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", a, Q5_UnitType_ShowAdditionalOptionsInternalOnly)
                    End If
                End If
                ' Answers for the two Unit Type questions are copied separately, so one can be
                ' Nothing while the other holds a value.
                If Q4_UnitType_UnitType IsNot Nothing Then
                    QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
                End If
                If Q5_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then
                    QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
                End If
            End Sub

            ''' <summary>
            ''' Resolves the single "Required Panels" question for the left panel of the interior
            ''' row.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions3()
                If oWindow Is Nothing Then Exit Sub
                Group6_RequiredPanels = oWindow.QuestionGroups("Required Panels")
                If Group6_RequiredPanels IsNot Nothing Then
                    ' Direct lookup in the window's group. The parent is asked only if this
                    ' returns Nothing.
                    Q7_RequiredPanels_LeftPanelInteriorRow = Group6_RequiredPanels.Questions("Left Panel (Interior Row)")
                End If
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q7_RequiredPanels_LeftPanelInteriorRow Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Required Panels", "Left Panel (Interior Row)", a, Q7_RequiredPanels_LeftPanelInteriorRow)
                    End If
                End If
                If Q7_RequiredPanels_LeftPanelInteriorRow IsNot Nothing Then
                    QV7_RequiredPanels_LeftPanelInteriorRowAnswer = Q7_RequiredPanels_LeftPanelInteriorRow.CurrentAnswerBackendName
                End If
            End Sub

            ''' <summary>
            ''' Runs the non-question init first and then the three question routines. Each one
            ''' checks oWindow itself, so a Nothing window leaves every field at its default without
            ''' throwing.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal oWindow As WeltaRia.AWindow)
                Me.oWindow = oWindow
                ' Called after oWindow is assigned, since it reads SeriesID from the window.
                InitOtherFields()
                InitQuestions1()
                InitQuestions2()
                InitQuestions3()
            End Sub

        End Class ' WindowInfo_WNAE169

#End Region

#Region "WindowInfo Class for WNAE170 - Appended From PK270.591"

        ''' <summary>
        ''' Mirrors the previous class, except that its Required Panels question is the right panel
        ''' of the interior row rather than the left.
        ''' </summary>
        Private Class WindowInfo_WNAE170

            Public oWindow As WeltaRia.AWindow

            Public iSeriesID As Integer

            Public Group1_Glass As WeltaRia.QuestionGroup
            Public Q2_Glass_GlazingMethod As WeltaRia.Question
            Public QV2_Glass_GlazingMethodAnswer As String

            Public Group3_UnitType As WeltaRia.QuestionGroup
            Public Q4_UnitType_UnitType As WeltaRia.Question
            Public QV4_UnitType_UnitTypeAnswer As String
            Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As WeltaRia.Question
            Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

            Public Group6_RequiredPanels As WeltaRia.QuestionGroup
            ''' <summary>
            ''' Named for the right panel. It is filled from the same group name as the left-panel
            ''' question in the previous class.
            ''' </summary>
            Public Q7_RequiredPanels_RightPanelInteriorRow As WeltaRia.Question
            Public QV7_RequiredPanels_RightPanelInteriorRowAnswer As String

            <WeltaRia.JitInPKCaching>
            Private Sub InitOtherFields()
                If oWindow Is Nothing Then Exit Sub
                iSeriesID = oWindow.SeriesID
            End Sub

            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions1()
                If oWindow Is Nothing Then Exit Sub
                Group1_Glass = oWindow.QuestionGroups("Glass")
                If Group1_Glass IsNot Nothing Then
                    Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                End If
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q2_Glass_GlazingMethod Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", a, Q2_Glass_GlazingMethod)
                    End If
                End If
                If Q2_Glass_GlazingMethod IsNot Nothing Then
                    QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
            End Sub

            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions2()
                If oWindow Is Nothing Then Exit Sub
                Group3_UnitType = oWindow.QuestionGroups("Unit Type")
                If Group3_UnitType IsNot Nothing Then
                    Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
                    Q5_UnitType_ShowAdditionalOptionsInternalOnly = Group3_UnitType.Questions("Show Additional Options  (Internal Only)")
                End If
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q4_UnitType_UnitType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", a, Q4_UnitType_UnitType)
                    End If
                    If Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", a, Q5_UnitType_ShowAdditionalOptionsInternalOnly)
                    End If
                End If
                If Q4_UnitType_UnitType IsNot Nothing Then
                    QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
                End If
                If Q5_UnitType_ShowAdditionalOptionsInternalOnly IsNot Nothing Then
                    QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
                End If
            End Sub

            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions3()
                If oWindow Is Nothing Then Exit Sub
                Group6_RequiredPanels = oWindow.QuestionGroups("Required Panels")
                If Group6_RequiredPanels IsNot Nothing Then
                    ' This key differs from the left-panel class only in its first word; the
                    ' fallback call below repeats it exactly.
                    Q7_RequiredPanels_RightPanelInteriorRow = Group6_RequiredPanels.Questions("Right Panel (Interior Row)")
                End If
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q7_RequiredPanels_RightPanelInteriorRow Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Required Panels", "Right Panel (Interior Row)", a, Q7_RequiredPanels_RightPanelInteriorRow)
                    End If
                End If
                If Q7_RequiredPanels_RightPanelInteriorRow IsNot Nothing Then
                    QV7_RequiredPanels_RightPanelInteriorRowAnswer = Q7_RequiredPanels_RightPanelInteriorRow.CurrentAnswerBackendName
                End If
            End Sub

            ''' <summary>
            ''' Same construction order as the left-panel class: series ID first, then the Glass,
            ''' Unit Type and Required Panels lookups.
            ''' </summary>
            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal oWindow As WeltaRia.AWindow)
                Me.oWindow = oWindow
                InitOtherFields()
                InitQuestions1()
                InitQuestions2()
                InitQuestions3()
            End Sub

        End Class ' WindowInfo_WNAE170

#End Region

#Region "WindowInfo Class for WNAE185 - Appended From PK280.591"

        ''' <summary>
        ''' Exterior-panel Glass variant with its own flag pair; it resolves the same three
        ''' questions, in the same order, as the earlier exterior-panel classes.
        ''' </summary>
        Private Class WindowInfo_WNAE185

            Public oWindow As WeltaRia.AWindow
            ''' <summary>
            ''' The flag pair starts as True and its CF values start as False; the constructor does
            ''' not set them.
            ''' </summary>
            Public CFNotSet_A135I755Cgto As Boolean = True
            Public CF_A135I755Cgto As Boolean
            Public CFNotSet_A135I755Cmto As Boolean = True
            Public CF_A135I755Cmto As Boolean

            Public Group1_Glass As WeltaRia.QuestionGroup
            Public Q2_Glass_GlassType As WeltaRia.Question
            Public QV2_Glass_GlassTypeAnswer As String
            Public Q3_Glass_GlazingMethod As WeltaRia.Question
            Public QV3_Glass_GlazingMethodAnswer As String
            Public Q4_Glass_ExteriorPanelGlassType As WeltaRia.Question
            Public QV4_Glass_ExteriorPanelGlassTypeAnswer As String

            <WeltaRia.JitInPKCaching>
            Private Sub InitQuestions1()
                If oWindow Is Nothing Then Exit Sub
                Group1_Glass = oWindow.QuestionGroups("Glass")
                If Group1_Glass IsNot Nothing Then
                    Q2_Glass_GlassType = Group1_Glass.Questions("Glass Type")
                    Q3_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                    Q4_Glass_ExteriorPanelGlassType = Group1_Glass.Questions("Exterior Panel Glass Type")
                End If
                ' A parent window is consulted only for questions the window's own group did not
                ' provide, and each miss triggers one FindQuestion call.
                If oWindow.ParentWindow IsNot Nothing Then
                    Dim a As WeltaRia.QuestionGroup = Nothing
                    If Q2_Glass_GlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", a, Q2_Glass_GlassType)
                    End If
                    If Q3_Glass_GlazingMethod Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", a, Q3_Glass_GlazingMethod)
                    End If
                    If Q4_Glass_ExteriorPanelGlassType Is Nothing Then
                        oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", a, Q4_Glass_ExteriorPanelGlassType)
                    End If
                End If
                If Q2_Glass_GlassType IsNot Nothing Then
                    QV2_Glass_GlassTypeAnswer = Q2_Glass_GlassType.CurrentAnswerBackendName
                End If
                If Q3_Glass_GlazingMethod IsNot Nothing Then
                    QV3_Glass_GlazingMethodAnswer = Q3_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
                If Q4_Glass_ExteriorPanelGlassType IsNot Nothing Then
                    QV4_Glass_ExteriorPanelGlassTypeAnswer = Q4_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
                End If
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal oWindow As WeltaRia.AWindow)
                Me.oWindow = oWindow
                InitQuestions1()
            End Sub

        End Class ' WindowInfo_WNAE185

        ''' <summary>
        ''' Caches the GAI value of its grille app at construction. A Nothing app leaves iGAI at 0.
        ''' </summary>
        Private Class GrilleAppInfo_WNAE185

            Public ga As WeltaRia.AGrilleApp
            Public iGAI As Integer

            <WeltaRia.JitInPKCaching>
            Private Sub InitOtherFields()
                If ga Is Nothing Then Exit Sub
                iGAI = ga.GAI
            End Sub

            <WeltaRia.JitInPKCaching>
            Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
                Me.ga = ga
                InitOtherFields()
            End Sub

        End Class ' GrilleAppInfo_WNAE185

#End Region

#Region "WindowInfo Class for WNAE184 - Appended From PK410.591"

        Partial Private Class WindowInfo_WNAE184

            ''' <summary>
            ''' Declares the window and answer fields for this class; its constructor and init
            ''' routines, if any, are not part of this declaration.
            ''' </summary>
            Public oWindow As WeltaRia.AWindow
            ''' <summary>
            ''' Unlike the other CF fields in this file, these two have no NotSet companion and
            ''' start as False.
            ''' </summary>
            Public CF_A134I755Cgto As Boolean
            Public CF_A134I755Cmto As Boolean

            ''' <summary>
            ''' Holds the same Glass group and questions as the exterior-panel classes, but this
            ''' declaration contains no code that assigns them.
            ''' </summary>
            Public Group1_Glass As WeltaRia.QuestionGroup
            Public Q2_Glass_GlassType As WeltaRia.Question
            Public QV2_Glass_GlassTypeAnswer As String
            Public Q3_Glass_GlazingMethod As WeltaRia.Question
            Public QV3_Glass_GlazingMethodAnswer As String
            ''' <summary>
            ''' With the other Q and QV fields, this one stays Nothing until some code assigns it,
            ''' since this declaration has no initializer.
            ''' </summary>
            Public Q4_Glass_ExteriorPanelGlassType As WeltaRia.Question
            Public QV4_Glass_ExteriorPanelGlassTypeAnswer As String

        End Class ' WindowInfo_WNAE184


#End Region

#Region "Global Info Class"

#End Region
#End Region

End Class ' GeneratedScript_BillOfMaterials
