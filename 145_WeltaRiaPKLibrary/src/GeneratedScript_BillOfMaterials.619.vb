' Captures selected values from windows, grille applications and wraps, once, when each nested
' class is constructed. Each class takes one AWindow, AGrilleApp or MIREVELWrapping in its
' constructor and copies values from it into public fields. The window classes find each named
' question in a fixed order: first in the window's own question group, then through
' ParentWindow.FindQuestion for any question still Nothing. Only after that do they read
' CurrentAnswerBackendName from each question they found. Plain values such as SeriesID,
' ProductConfiguration, GAI and the wrap width are copied by InitOtherFields, which runs before
' any question lookup. Nothing is refreshed after construction, so a changed answer needs a new
' instance, and a Nothing source leaves every field at its default.
Imports ZALDETIA.DataLayer
Imports WeltaRia.PKLibrary.Script
Imports System.Math


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "FlattenedF_And_Code_Generated classes"
    
    
    Partial Private Class WindowInfo_WNAE184
        
        ' Traversed members
        Public CFNotSet_A134I755Cgto As Boolean = True
        ''' <summary>
        ''' Both not-set flags start True, and neither the constructor nor InitQuestions1 reads or
        ''' writes them, so they hold that starting value after construction.
        ''' </summary>
        Public CFNotSet_A134I755Cmto As Boolean = True
        
        ''' <summary>
        ''' Stores the window before resolving the glass questions because InitQuestions1 reads
        ''' Me.oWindow; with the two lines swapped, the lookup would return at its Nothing check and
        ''' leave every question and answer field Nothing.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        
        ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"]
        ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"].CurrentAnswerBackendName
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
        ' oWindow.QuestionGroups["Glass"].Questions["Exterior Panel Glass Type"]
        ' oWindow.QuestionGroups["Glass"].Questions["Exterior Panel Glass Type"].CurrentAnswerBackendName
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            ' A Nothing window ends the lookup here, before the QuestionGroups access below, so
            ' group, question and answer fields all keep their Nothing default instead of raising
            ' a null reference error.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"]
            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            ' The three glass questions are read from the window's own Glass group only when that
            ' lookup yields a group; otherwise all three stay Nothing and each one falls through
            ' to the parent search below.
            If (Not (Me.Group1_Glass) Is Nothing) Then
                Me.Q2_Glass_GlassType = Me.Group1_Glass.Questions("Glass Type")
                ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
                Me.Q3_Glass_GlazingMethod = Me.Group1_Glass.Questions("Glazing Method")
                ' oWindow.QuestionGroups["Glass"].Questions["Exterior Panel Glass Type"]
                Me.Q4_Glass_ExteriorPanelGlassType = Me.Group1_Glass.Questions("Exterior Panel Glass Type")
            End If
            ' Parent fallback: any question the window itself did not supply is looked up by group
            ' name and question name through ParentWindow; with no parent window, unresolved
            ' questions simply stay Nothing.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                ' One scratch group variable is passed to every FindQuestion call in this block
                ' and is not reset between calls; only the question fields are read after the
                ' calls.
                Dim oGroup As QuestionGroup = Nothing
                ' Each fallback has its own guard, so a question found in the window's own group
                ' is never replaced by the parent's; for example, if Glass Type exists locally but
                ' Glazing Method does not, only the Glazing Method lookup reaches the parent.
                If (Me.Q2_Glass_GlassType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oGroup, Me.Q2_Glass_GlassType)
                End If
                If (Me.Q3_Glass_GlazingMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oGroup, Me.Q3_Glass_GlazingMethod)
                End If
                If (Me.Q4_Glass_ExteriorPanelGlassType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", oGroup, Me.Q4_Glass_ExteriorPanelGlassType)
                End If
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"].CurrentAnswerBackendName
            If (Not (Me.Q2_Glass_GlassType) Is Nothing) Then
                ' Answers are read only after the parent fallback, so questions found on the
                ' parent also supply an answer; a question still Nothing leaves its answer string
                ' Nothing, and the string is not updated if the answer later changes.
                Me.QV2_Glass_GlassTypeAnswer = Me.Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
            If (Not (Me.Q3_Glass_GlazingMethod) Is Nothing) Then
                Me.QV3_Glass_GlazingMethodAnswer = Me.Q3_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Exterior Panel Glass Type"].CurrentAnswerBackendName
            If (Not (Me.Q4_Glass_ExteriorPanelGlassType) Is Nothing) Then
                Me.QV4_Glass_ExteriorPanelGlassTypeAnswer = Me.Q4_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Snapshot of one grille application: the object is kept in ga and its GAI value is copied
    ''' into iGAI once, at construction.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE184
        Public ga As AGrilleApp
        
        ' Traversed members
        Public iGAI As Integer
        
        ''' <summary>
        ''' ga must be assigned before InitOtherFields runs, because that method reads Me.ga and
        ''' would otherwise take its Nothing path and skip the copy.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            ' With a Nothing grille application, iGAI keeps the Integer default of 0, which cannot
            ' be told apart from a real GAI of 0.
            If (Me.ga Is Nothing) Then
                Return
            End If
            ' ga.GAI
            Me.iGAI = Me.ga.GAI
        End Sub
    End Class
    
    ''' <summary>
    ''' Uses the same lookup pattern as the 183 and 184 window snapshots, but its third glass
    ''' question is Interior Panel Glass Type instead of Exterior Panel Glass Type, and Glazing
    ''' Method is numbered fourth rather than third.
    ''' </summary>
    Private Class WindowInfo_WNAE187
        Public oWindow As AWindow
        
        ' Traversed members
        Public CFNotSet_A176I755Cgto As Boolean = True
        ''' <summary>
        ''' Each value flag starts at the Boolean default of False and is paired with a not-set flag
        ''' that starts True; neither the constructor nor InitQuestions1 changes either flag in a
        ''' pair.
        ''' </summary>
        Public CF_A176I755Cgto As Boolean
        Public CFNotSet_A176I755Cmto As Boolean = True
        Public CF_A176I755Cmto As Boolean
        
        ''' <summary>
        ''' The window is assigned first so that InitQuestions1, which starts by checking
        ''' Me.oWindow, can resolve the three glass questions.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        
        ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"]
        Public Group1_Glass As QuestionGroup
        ''' <summary>
        ''' The Question reference is kept next to its answer string, so callers can still reach the
        ''' Question object after the answer snapshot has been taken.
        ''' </summary>
        Public Q2_Glass_GlassType As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"].CurrentAnswerBackendName
        Public QV2_Glass_GlassTypeAnswer As String
        ' oWindow.QuestionGroups["Glass"].Questions["Interior Panel Glass Type"]
        Public Q3_Glass_InteriorPanelGlassType As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Interior Panel Glass Type"].CurrentAnswerBackendName
        Public QV3_Glass_InteriorPanelGlassTypeAnswer As String
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
        Public Q4_Glass_GlazingMethod As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
        Public QV4_Glass_GlazingMethodAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            ' Returning on a Nothing window leaves all three questions and their answers Nothing;
            ' later code must allow for Nothing answers as well as real ones.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"]
            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            ' Local lookup first: questions found here take priority, and the parent block below
            ' only fills in the ones this group did not provide.
            If (Not (Me.Group1_Glass) Is Nothing) Then
                Me.Q2_Glass_GlassType = Me.Group1_Glass.Questions("Glass Type")
                ' oWindow.QuestionGroups["Glass"].Questions["Interior Panel Glass Type"]
                Me.Q3_Glass_InteriorPanelGlassType = Me.Group1_Glass.Questions("Interior Panel Glass Type")
                ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
                Me.Q4_Glass_GlazingMethod = Me.Group1_Glass.Questions("Glazing Method")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                ' The same scratch group variable serves all three fallback calls below.
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q2_Glass_GlassType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oGroup, Me.Q2_Glass_GlassType)
                End If
                ' Example: a window whose Glass group lacks Interior Panel Glass Type but has the
                ' other two sends only this question to the parent's FindQuestion.
                If (Me.Q3_Glass_InteriorPanelGlassType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", oGroup, Me.Q3_Glass_InteriorPanelGlassType)
                End If
                If (Me.Q4_Glass_GlazingMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oGroup, Me.Q4_Glass_GlazingMethod)
                End If
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"].CurrentAnswerBackendName
            If (Not (Me.Q2_Glass_GlassType) Is Nothing) Then
                ' Reading answers here, after both lookup stages, means an answer from a
                ' parent-supplied question is captured exactly like a local one.
                Me.QV2_Glass_GlassTypeAnswer = Me.Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Interior Panel Glass Type"].CurrentAnswerBackendName
            If (Not (Me.Q3_Glass_InteriorPanelGlassType) Is Nothing) Then
                Me.QV3_Glass_InteriorPanelGlassTypeAnswer = Me.Q3_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
            If (Not (Me.Q4_Glass_GlazingMethod) Is Nothing) Then
                Me.QV4_Glass_GlazingMethodAnswer = Me.Q4_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Behaves the same as the other grille snapshots: GAI is copied once, and a Nothing ga leaves
    ''' iGAI at 0.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE187
        Public ga As AGrilleApp
        
        ' Traversed members
        Public iGAI As Integer
        
        ''' <summary>
        ''' Assignment comes before InitOtherFields because that method reads the field, not the
        ''' constructor argument.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            ' A Nothing ga skips the copy, leaving iGAI at 0.
            If (Me.ga Is Nothing) Then
                Return
            End If
            ' ga.GAI
            Me.iGAI = Me.ga.GAI
        End Sub
    End Class
    
    ''' <summary>
    ''' Resolves the same three glass questions as WindowInfo_WNAE184, in the same order and with
    ''' the same local-then-parent rule, and carries its own pair of not-set and value flags.
    ''' </summary>
    Private Class WindowInfo_WNAE183
        Public oWindow As AWindow
        
        ' Traversed members
        Public CFNotSet_A133I755Cgto As Boolean = True
        ''' <summary>
        ''' Value flags start False while their not-set partners start True; construction does not
        ''' change any of the four.
        ''' </summary>
        Public CF_A133I755Cgto As Boolean
        Public CFNotSet_A133I755Cmto As Boolean = True
        Public CF_A133I755Cmto As Boolean
        
        ''' <summary>
        ''' The constructor does nothing beyond storing the window and running one lookup pass, so
        ''' the answer strings reflect the window's state at this moment only.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        
        ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"]
        Public Group1_Glass As QuestionGroup
        ''' <summary>
        ''' Stays Nothing when neither the window's Glass group nor the parent search yields Glass
        ''' Type.
        ''' </summary>
        Public Q2_Glass_GlassType As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"].CurrentAnswerBackendName
        Public QV2_Glass_GlassTypeAnswer As String
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
        Public Q3_Glass_GlazingMethod As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
        Public QV3_Glass_GlazingMethodAnswer As String
        ' oWindow.QuestionGroups["Glass"].Questions["Exterior Panel Glass Type"]
        Public Q4_Glass_ExteriorPanelGlassType As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Exterior Panel Glass Type"].CurrentAnswerBackendName
        Public QV4_Glass_ExteriorPanelGlassTypeAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            ' Each Init method repeats the window check itself, so it stays valid even if it is
            ' called on its own.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"]
            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            ' When the window has no Glass group, all three questions go to the parent search;
            ' with no parent either, all three answers end up Nothing.
            If (Not (Me.Group1_Glass) Is Nothing) Then
                Me.Q2_Glass_GlassType = Me.Group1_Glass.Questions("Glass Type")
                ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
                Me.Q3_Glass_GlazingMethod = Me.Group1_Glass.Questions("Glazing Method")
                ' oWindow.QuestionGroups["Glass"].Questions["Exterior Panel Glass Type"]
                Me.Q4_Glass_ExteriorPanelGlassType = Me.Group1_Glass.Questions("Exterior Panel Glass Type")
            End If
            ' The parent is consulted only for questions still Nothing after the local pass;
            ' questions the window supplied are left alone.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                ' Shared scratch group for the three FindQuestion calls; it is not cleared between
                ' calls.
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q2_Glass_GlassType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", oGroup, Me.Q2_Glass_GlassType)
                End If
                If (Me.Q3_Glass_GlazingMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oGroup, Me.Q3_Glass_GlazingMethod)
                End If
                If (Me.Q4_Glass_ExteriorPanelGlassType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", oGroup, Me.Q4_Glass_ExteriorPanelGlassType)
                End If
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glass Type"].CurrentAnswerBackendName
            If (Not (Me.Q2_Glass_GlassType) Is Nothing) Then
                ' Answer snapshots follow the fallback so that parent-supplied questions are
                ' included.
                Me.QV2_Glass_GlassTypeAnswer = Me.Q2_Glass_GlassType.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
            If (Not (Me.Q3_Glass_GlazingMethod) Is Nothing) Then
                ' Glazing Method is the third question in this class but the second in some
                ' sibling snapshots; the field names carry that numbering, so each class is
                ' matched by name, not by position.
                Me.QV3_Glass_GlazingMethodAnswer = Me.Q3_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Exterior Panel Glass Type"].CurrentAnswerBackendName
            If (Not (Me.Q4_Glass_ExteriorPanelGlassType) Is Nothing) Then
                ' Exterior Panel Glass Type is captured here, while the 187 snapshot captures
                ' Interior Panel Glass Type in the same role.
                Me.QV4_Glass_ExteriorPanelGlassTypeAnswer = Me.Q4_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Grille snapshot paired with the 183 window snapshot; its behaviour matches the other grille
    ''' snapshots.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE183
        Public ga As AGrilleApp
        
        ' Traversed members
        Public iGAI As Integer
        
        ''' <summary>
        ''' The constructor stores ga before the copy so that InitOtherFields sees it.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            ' With no grille application, iGAI stays 0.
            If (Me.ga Is Nothing) Then
                Return
            End If
            ' ga.GAI
            Me.iGAI = Me.ga.GAI
        End Sub
    End Class
    
    ''' <summary>
    ''' Captures the window's product configuration and the Unit Type group's Mulling Construction
    ''' Method answer.
    ''' </summary>
    Private Class WindowInfo_WNAE165
        Public oWindow As AWindow
        
        ' Traversed members
        Public iPConf As ProductConfigurations = ProductConfigurations.None
        
        ''' <summary>
        ''' InitOtherFields and InitQuestions1 write separate fields and each checks the window for
        ''' Nothing itself, so their order does not change the result.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iPConf at ProductConfigurations.None, the value set by its
            ' initializer, rather than an unset enum value.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.ProductConfiguration
            Me.iPConf = Me.oWindow.ProductConfiguration
        End Sub
        
        ' oWindow.QuestionGroups["Unit Type"].Questions["Mulling Construction Method"]
        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Filled from the window's Unit Type group, or else from the parent's FindQuestion; stays
        ''' Nothing if both fail.
        ''' </summary>
        Public Q2_UnitType_MullingConstructionMethod As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Mulling Construction Method"].CurrentAnswerBackendName
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            ' An early return here leaves the mulling question and its answer Nothing.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Mulling Construction Method"]
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            ' Only a found Unit Type group is searched for the mulling question.
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                Me.Q2_UnitType_MullingConstructionMethod = Me.Group1_UnitType.Questions("Mulling Construction Method")
            End If
            ' When no local mulling question was found and a parent window exists, the parent is
            ' searched under the same group and question names.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q2_UnitType_MullingConstructionMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup, Me.Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Mulling Construction Method"].CurrentAnswerBackendName
            If (Not (Me.Q2_UnitType_MullingConstructionMethod) Is Nothing) Then
                ' Captured once; a later change to the mulling method answer is not reflected in
                ' this string.
                Me.QV2_UnitType_MullingConstructionMethodAnswer = Me.Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Same mulling question lookup as WindowInfo_WNAE165, but without the product configuration
    ''' copy.
    ''' </summary>
    Private Class WindowInfo_WNAE166
        Public oWindow As AWindow
        
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            ' Only one lookup pass runs, so this class holds just the Unit Type group, the mulling
            ' question and its answer.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        
        ' oWindow.QuestionGroups["Unit Type"].Questions["Mulling Construction Method"]
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Mulling Construction Method"].CurrentAnswerBackendName
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            ' A Nothing window leaves all three fields Nothing.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Mulling Construction Method"]
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            ' The question is read from the local group only when the group lookup yields one.
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                Me.Q2_UnitType_MullingConstructionMethod = Me.Group1_UnitType.Questions("Mulling Construction Method")
            End If
            ' Parent fallback follows the same local-first rule as the other window snapshots.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q2_UnitType_MullingConstructionMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oGroup, Me.Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Mulling Construction Method"].CurrentAnswerBackendName
            If (Not (Me.Q2_UnitType_MullingConstructionMethod) Is Nothing) Then
                ' An unresolved question leaves the answer Nothing, not an empty string.
                Me.QV2_UnitType_MullingConstructionMethodAnswer = Me.Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Captures the series ID plus answers from three groups: Glazing Method, Unit Type with its
    ''' show-additional-options question, and the center-left interior-row required panel.
    ''' </summary>
    Private Class WindowInfo_WNAE174
        Public oWindow As AWindow
        
        ' Traversed members
        Public iSeriesID As Integer
        
        ''' <summary>
        ''' Three question passes run after the series copy; each checks the window and searches its
        ''' own group independently, so a missing group in one pass does not affect the others.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iSeriesID at 0, so a real series ID of 0 cannot be told
            ' apart from a missing window.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.SeriesID
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
        Public Group1_Glass As QuestionGroup
        ''' <summary>
        ''' Resolved locally from the Glass group first, then from the parent if needed.
        ''' </summary>
        Public Q2_Glass_GlazingMethod As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
        Public QV2_Glass_GlazingMethodAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            ' Each question pass has its own Nothing check because it can run independently of the
            ' others.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            ' A missing Glass group sends Glazing Method straight to the parent search.
            If (Not (Me.Group1_Glass) Is Nothing) Then
                Me.Q2_Glass_GlazingMethod = Me.Group1_Glass.Questions("Glazing Method")
            End If
            ' FindQuestion receives the same group and question names used in the local lookup, so
            ' the parent is searched for the identical question.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q2_Glass_GlazingMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oGroup, Me.Q2_Glass_GlazingMethod)
                End If
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
            If (Not (Me.Q2_Glass_GlazingMethod) Is Nothing) Then
                ' The answer is read only when one of the two lookups succeeded.
                Me.QV2_Glass_GlazingMethodAnswer = Me.Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        
        ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"]
        Public Group3_UnitType As QuestionGroup
        ''' <summary>
        ''' The group field is numbered 3 and the questions 4 and 5 because numbering continues from
        ''' InitQuestions1 within this class.
        ''' </summary>
        Public Q4_UnitType_UnitType As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"].CurrentAnswerBackendName
        Public QV4_UnitType_UnitTypeAnswer As String
        ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"]
        Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"].CurrentAnswerBackendName
        Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions2()
            ' Returning here leaves both Unit Type questions and their answers Nothing.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"]
            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            ' Both questions come from one fetch of the Unit Type group; if that fetch yields
            ' nothing, both go to the parent search.
            If (Not (Me.Group3_UnitType) Is Nothing) Then
                Me.Q4_UnitType_UnitType = Me.Group3_UnitType.Questions("Unit Type")
                ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"]
                Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly = Me.Group3_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q4_UnitType_UnitType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Me.Q4_UnitType_UnitType)
                End If
                ' Each question has its own guard, so the parent may be asked for one, both or
                ' neither.
                If (Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then
                    ' The question name contains two spaces before the parenthesis; lookups match
                    ' the exact name, so normalising the spacing here would stop the question
                    ' being found.
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly)
                End If
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"].CurrentAnswerBackendName
            If (Not (Me.Q4_UnitType_UnitType) Is Nothing) Then
                ' Unit Type answer snapshot, taken after both lookup stages.
                Me.QV4_UnitType_UnitTypeAnswer = Me.Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"].CurrentAnswerBackendName
            If (Not (Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly) Is Nothing) Then
                ' Stays Nothing when the show-additional-options question was found neither
                ' locally nor on the parent.
                Me.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
        End Sub
        
        ' oWindow.QuestionGroups["Required Panels"].Questions["Center Left Panel (Interior Row)"]
        Public Group6_RequiredPanels As QuestionGroup
        ''' <summary>
        ''' Center-left interior-row panel question; the sibling classes 171 and 175 capture the
        ''' center and center-right panels in the same slot.
        ''' </summary>
        Public Q7_RequiredPanels_CenterLeftPanelInteriorRow As Question
        ' oWindow.QuestionGroups["Required Panels"].Questions["Center Left Panel (Interior Row)"].CurrentAnswerBackendName
        Public QV7_RequiredPanels_CenterLeftPanelInteriorRowAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions3()
            ' A Nothing window leaves the required-panel question and its answer Nothing.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Required Panels"].Questions["Center Left Panel (Interior Row)"]
            Me.Group6_RequiredPanels = Me.oWindow.QuestionGroups("Required Panels")
            ' The panel question is read only from a Required Panels group that the window
            ' actually returned.
            If (Not (Me.Group6_RequiredPanels) Is Nothing) Then
                Me.Q7_RequiredPanels_CenterLeftPanelInteriorRow = Me.Group6_RequiredPanels.Questions("Center Left Panel (Interior Row)")
            End If
            ' Parent search uses the Required Panels group name and the exact panel question name.
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q7_RequiredPanels_CenterLeftPanelInteriorRow Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Required Panels", "Center Left Panel (Interior Row)", oGroup, Me.Q7_RequiredPanels_CenterLeftPanelInteriorRow)
                End If
            End If
            ' oWindow.QuestionGroups["Required Panels"].Questions["Center Left Panel (Interior Row)"].CurrentAnswerBackendName
            If (Not (Me.Q7_RequiredPanels_CenterLeftPanelInteriorRow) Is Nothing) Then
                ' Captured once at construction, like every other answer in these snapshots.
                Me.QV7_RequiredPanels_CenterLeftPanelInteriorRowAnswer = Me.Q7_RequiredPanels_CenterLeftPanelInteriorRow.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Same shape as WindowInfo_WNAE174, except that the required-panel question is Center Panel
    ''' (Interior Row).
    ''' </summary>
    Private Class WindowInfo_WNAE171
        Public oWindow As AWindow
        
        ' Traversed members
        Public iSeriesID As Integer
        
        ''' <summary>
        ''' Same call order as the 174 snapshot: series ID first, then the three independent
        ''' question passes.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            ' iSeriesID stays 0 for a Nothing window.
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.SeriesID
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
        Public QV2_Glass_GlazingMethodAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            ' Glazing Method comes from the local Glass group when present; otherwise it is left
            ' for the parent search.
            If (Not (Me.Group1_Glass) Is Nothing) Then
                Me.Q2_Glass_GlazingMethod = Me.Group1_Glass.Questions("Glazing Method")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q2_Glass_GlazingMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oGroup, Me.Q2_Glass_GlazingMethod)
                End If
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
            If (Not (Me.Q2_Glass_GlazingMethod) Is Nothing) Then
                Me.QV2_Glass_GlazingMethodAnswer = Me.Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        
        ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"]
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"].CurrentAnswerBackendName
        Public QV4_UnitType_UnitTypeAnswer As String
        ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"]
        Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"].CurrentAnswerBackendName
        Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions2()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"]
            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group3_UnitType) Is Nothing) Then
                Me.Q4_UnitType_UnitType = Me.Group3_UnitType.Questions("Unit Type")
                ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"]
                Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly = Me.Group3_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q4_UnitType_UnitType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Me.Q4_UnitType_UnitType)
                End If
                If (Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly)
                End If
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"].CurrentAnswerBackendName
            If (Not (Me.Q4_UnitType_UnitType) Is Nothing) Then
                Me.QV4_UnitType_UnitTypeAnswer = Me.Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"].CurrentAnswerBackendName
            If (Not (Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly) Is Nothing) Then
                Me.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
        End Sub
        
        ' oWindow.QuestionGroups["Required Panels"].Questions["Center Panel (Interior Row)"]
        Public Group6_RequiredPanels As QuestionGroup
        ''' <summary>
        ''' Holds the center interior-row panel question; it stays Nothing when neither the window
        ''' nor the parent provides it.
        ''' </summary>
        Public Q7_RequiredPanels_CenterPanelInteriorRow As Question
        ' oWindow.QuestionGroups["Required Panels"].Questions["Center Panel (Interior Row)"].CurrentAnswerBackendName
        Public QV7_RequiredPanels_CenterPanelInteriorRowAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions3()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Required Panels"].Questions["Center Panel (Interior Row)"]
            Me.Group6_RequiredPanels = Me.oWindow.QuestionGroups("Required Panels")
            If (Not (Me.Group6_RequiredPanels) Is Nothing) Then
                ' The exact question name, parentheses included, must match the configured
                ' question for the local lookup to succeed.
                Me.Q7_RequiredPanels_CenterPanelInteriorRow = Me.Group6_RequiredPanels.Questions("Center Panel (Interior Row)")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q7_RequiredPanels_CenterPanelInteriorRow Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Required Panels", "Center Panel (Interior Row)", oGroup, Me.Q7_RequiredPanels_CenterPanelInteriorRow)
                End If
            End If
            ' oWindow.QuestionGroups["Required Panels"].Questions["Center Panel (Interior Row)"].CurrentAnswerBackendName
            If (Not (Me.Q7_RequiredPanels_CenterPanelInteriorRow) Is Nothing) Then
                ' Answer read after the fallback so that a parent-supplied panel question also
                ' yields its answer.
                Me.QV7_RequiredPanels_CenterPanelInteriorRowAnswer = Me.Q7_RequiredPanels_CenterPanelInteriorRow.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Same shape as WindowInfo_WNAE174, except that the required-panel question is Center Right
    ''' Panel (Interior Row).
    ''' </summary>
    Private Class WindowInfo_WNAE175
        Public oWindow As AWindow
        
        ' Traversed members
        Public iSeriesID As Integer
        
        ''' <summary>
        ''' Series ID is copied before the question passes; all four methods are separate and
        ''' tolerate a Nothing window.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.SeriesID
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub
        
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
        Public QV2_Glass_GlazingMethodAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"]
            Me.Group1_Glass = Me.oWindow.QuestionGroups("Glass")
            If (Not (Me.Group1_Glass) Is Nothing) Then
                Me.Q2_Glass_GlazingMethod = Me.Group1_Glass.Questions("Glazing Method")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q2_Glass_GlazingMethod Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oGroup, Me.Q2_Glass_GlazingMethod)
                End If
            End If
            ' oWindow.QuestionGroups["Glass"].Questions["Glazing Method"].CurrentAnswerBackendName
            If (Not (Me.Q2_Glass_GlazingMethod) Is Nothing) Then
                Me.QV2_Glass_GlazingMethodAnswer = Me.Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If
        End Sub
        
        ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"]
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"].CurrentAnswerBackendName
        Public QV4_UnitType_UnitTypeAnswer As String
        ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"]
        Public Q5_UnitType_ShowAdditionalOptionsInternalOnly As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"].CurrentAnswerBackendName
        Public QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions2()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"]
            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group3_UnitType) Is Nothing) Then
                Me.Q4_UnitType_UnitType = Me.Group3_UnitType.Questions("Unit Type")
                ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"]
                Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly = Me.Group3_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q4_UnitType_UnitType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Me.Q4_UnitType_UnitType)
                End If
                If (Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then
                    ' The double space in this name must stay exactly as it is for the parent
                    ' lookup to match.
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oGroup, Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly)
                End If
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"].CurrentAnswerBackendName
            If (Not (Me.Q4_UnitType_UnitType) Is Nothing) Then
                Me.QV4_UnitType_UnitTypeAnswer = Me.Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Show Additional Options  (Internal Only)"].CurrentAnswerBackendName
            If (Not (Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly) Is Nothing) Then
                Me.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Me.Q5_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If
        End Sub
        
        ' oWindow.QuestionGroups["Required Panels"].Questions["Center Right Panel (Interior Row)"]
        Public Group6_RequiredPanels As QuestionGroup
        Public Q7_RequiredPanels_CenterRightPanelInteriorRow As Question
        ' oWindow.QuestionGroups["Required Panels"].Questions["Center Right Panel (Interior Row)"].CurrentAnswerBackendName
        Public QV7_RequiredPanels_CenterRightPanelInteriorRowAnswer As String
        
        <JitInPKCaching()>  _
        Private Sub InitQuestions3()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Required Panels"].Questions["Center Right Panel (Interior Row)"]
            Me.Group6_RequiredPanels = Me.oWindow.QuestionGroups("Required Panels")
            If (Not (Me.Group6_RequiredPanels) Is Nothing) Then
                ' Only a Required Panels group returned by the window is searched for the
                ' center-right panel question.
                Me.Q7_RequiredPanels_CenterRightPanelInteriorRow = Me.Group6_RequiredPanels.Questions("Center Right Panel (Interior Row)")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q7_RequiredPanels_CenterRightPanelInteriorRow Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Required Panels", "Center Right Panel (Interior Row)", oGroup, Me.Q7_RequiredPanels_CenterRightPanelInteriorRow)
                End If
            End If
            ' oWindow.QuestionGroups["Required Panels"].Questions["Center Right Panel (Interior Row)"].CurrentAnswerBackendName
            If (Not (Me.Q7_RequiredPanels_CenterRightPanelInteriorRow) Is Nothing) Then
                ' The center-right panel answer is captured once and stays Nothing when the
                ' question was not found.
                Me.QV7_RequiredPanels_CenterRightPanelInteriorRowAnswer = Me.Q7_RequiredPanels_CenterRightPanelInteriorRow.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Minimal snapshot that resolves only the Unit Type question and captures its answer.
    ''' </summary>
    Private Class WindowInfo_WNAE83
        Public oWindow As AWindow
        
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        
        ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"]
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"].CurrentAnswerBackendName
        Public QV2_UnitType_UnitTypeAnswer As String
        
        ''' <summary>
        ''' Same local-then-parent lookup as the larger snapshots, limited to one question.
        ''' </summary>
        <JitInPKCaching()>  _
        Private Sub InitQuestions1()
            If (Me.oWindow Is Nothing) Then
                Return
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"]
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                ' The group and question share the name Unit Type; the first string selects the
                ' group and the second the question inside it.
                Me.Q2_UnitType_UnitType = Me.Group1_UnitType.Questions("Unit Type")
            End If
            If (Not (Me.oWindow.ParentWindow) Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Me.Q2_UnitType_UnitType Is Nothing) Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Me.Q2_UnitType_UnitType)
                End If
            End If
            ' oWindow.QuestionGroups["Unit Type"].Questions["Unit Type"].CurrentAnswerBackendName
            If (Not (Me.Q2_UnitType_UnitType) Is Nothing) Then
                ' Nothing here when the question was found neither on the window nor through its
                ' parent.
                Me.QV2_UnitType_UnitTypeAnswer = Me.Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Snapshot of one wrap: the object is kept in oWrap and its width is taken once from GetWidth.
    ''' </summary>
    Private Class WrapInfo_WNAE162
        Public oWrap As MIREVELWrapping
        
        ' Traversed members
        Public fWrapWidth As Single
        
        ''' <summary>
        ''' oWrap is assigned before InitOtherFields because that method reads the field and would
        ''' otherwise skip the width call.
        ''' </summary>
        <JitInPKCaching()>  _
        Public Sub New(ByVal oWrap As MIREVELWrapping)
            Me.oWrap = oWrap
            InitOtherFields()
        End Sub
        
        <JitInPKCaching()>  _
        Private Sub InitOtherFields()
            ' A Nothing wrap leaves fWrapWidth at 0.0, which cannot be told apart from a real zero
            ' width.
            If (Me.oWrap Is Nothing) Then
                Return
            End If
            ' oWrap.GetWidth()
            Me.fWrapWidth = Me.oWrap.GetWidth
        End Sub
    End Class
#End Region
    
End Class
