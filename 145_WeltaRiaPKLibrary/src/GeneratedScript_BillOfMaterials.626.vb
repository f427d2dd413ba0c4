' Each nested class takes one configurator window or grille application and copies the values a
' bill-of-materials script needs into public fields when the object is built. For a window, the
' constructor stores the window, then runs InitOtherFields where present and the InitQuestions
' steps in order. Each step looks up a named question group on the window, pulls named questions
' from it, asks the parent window for any question still missing, and then copies each found
' question's current backend answer name into a string field. Grille wrappers copy only the
' application's GAI number. Because answers are copied once, a later change to an answer on the
' window is not seen by an object already built.
Option Explicit On
Option Strict Off

Imports System.Math
Imports ZALDETIA.Src.Unit.Utility

Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.PKLibrary.PK40.PKLib591
Imports WeltaRia.PKLibrary.PK52.PKLib591
Imports WeltaRia.PKLibrary.PK10.PKLib591
Imports WeltaRia.PKLibrary.PK3.PKLib591
Imports WeltaRia.PKLibrary.PK41.PKLib591


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    
    Partial Private Class WindowInfo_WNAE66
        
        
        ''' <summary>
        ''' Fills the Door Panel group, its three questions and their answer strings. The
        ''' constructor calls it after InitOtherFields and before InitQuestions2 and InitQuestions3.
        ''' None of the three question steps reads a field that another step writes, so reordering
        ''' them would not change the values they store.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' A window of Nothing returns at once and leaves the group, question and answer fields
            ' at Nothing. Every later Init step repeats this check on its own, so all of them are
            ' skipped the same way.
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The group is looked up by its display name on this window. If the group isn't there,
            ' the Nothing check below skips the direct question reads, and the questions are left
            ' for the parent lookup to fill.
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Not (Me.Group1_DoorPanel) Is Nothing) Then
                Me.Q2_DoorPanel_StandardGlazingMethod = Me.Group1_DoorPanel.Questions("Standard Glazing Method")
                Me.Q3_DoorPanel_NovatechGlassName = Me.Group1_DoorPanel.Questions("Novatech Glass Name")
                Me.Q4_DoorPanel_SpecialtyGlassName = Me.Group1_DoorPanel.Questions("Specialty Glass Name")
            End If
            ' Only questions that are still Nothing are sought on the parent, so a question found
            ' on this window wins over one of the same name on the parent. Without a parent
            ' window, the missing questions stay Nothing.
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                ' The same dummyConnection variable is passed to every FindQuestion call in this
                ' block, and its value is never read afterwards.
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_DoorPanel_StandardGlazingMethod Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", dummyConnection, Me.Q2_DoorPanel_StandardGlazingMethod)
                End If
                If (Me.Q3_DoorPanel_NovatechGlassName Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", dummyConnection, Me.Q3_DoorPanel_NovatechGlassName)
                End If
                If (Me.Q4_DoorPanel_SpecialtyGlassName Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", dummyConnection, Me.Q4_DoorPanel_SpecialtyGlassName)
                End If
            End If
            ' Answers are copied only after both lookups, so a question supplied by the parent
            ' also gets its answer cached. A question found nowhere leaves its answer string
            ' Nothing, and code reading these fields must handle that case.
            If (Not (Me.Q2_DoorPanel_StandardGlazingMethod) Is Nothing) Then
                ' CurrentAnswerBackendName is read once here. If the answer on the window changes
                ' later, this string keeps the value it had at construction.
                Me.QV2_DoorPanel_StandardGlazingMethodAnswer = Me.Q2_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            End If
            If (Not (Me.Q3_DoorPanel_NovatechGlassName) Is Nothing) Then
                Me.QV3_DoorPanel_NovatechGlassNameAnswer = Me.Q3_DoorPanel_NovatechGlassName.CurrentAnswerBackendName
            End If
            If (Not (Me.Q4_DoorPanel_SpecialtyGlassName) Is Nothing) Then
                Me.QV4_DoorPanel_SpecialtyGlassNameAnswer = Me.Q4_DoorPanel_SpecialtyGlassName.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Follows the same pattern as InitQuestions1, for the Sidelite Panel group with six
        ''' questions. The Q and QV numbers jump from 9 to 12 because Group10 and Q11 belong to the
        ''' Unit Type group filled by InitQuestions3. The numbers run across the whole class, not
        ''' per group.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' If the window has no Sidelite Panel group, all six question fields stay Nothing at
            ' this point and depend entirely on the parent lookup below.
            Me.Group5_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Not (Me.Group5_SidelitePanel) Is Nothing) Then
                Me.Q6_SidelitePanel_SideliteNovatechGlassName = Me.Group5_SidelitePanel.Questions("Sidelite Novatech Glass Name")
                Me.Q7_SidelitePanel_SideliteSpecialtyGlassName = Me.Group5_SidelitePanel.Questions("Sidelite Specialty Glass Name")
                Me.Q8_SidelitePanel_SideliteGlassFamily = Me.Group5_SidelitePanel.Questions("Sidelite Glass Family")
                Me.Q9_SidelitePanel_SideliteGlassSize = Me.Group5_SidelitePanel.Questions("Sidelite Glass Size")
                Me.Q12_SidelitePanel_SideliteGlassMoulding = Me.Group5_SidelitePanel.Questions("Sidelite Glass Moulding")
                Me.Q13_SidelitePanel_SidelitePanelNeeded = Me.Group5_SidelitePanel.Questions("Sidelite Panel Needed")
            End If
            ' Each of the six fallbacks is independent. For example, if Sidelite Glass Family is
            ' found locally but Sidelite Glass Size is not, only the size is taken from the
            ' parent.
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q6_SidelitePanel_SideliteNovatechGlassName Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", dummyConnection, Me.Q6_SidelitePanel_SideliteNovatechGlassName)
                End If
                If (Me.Q7_SidelitePanel_SideliteSpecialtyGlassName Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", dummyConnection, Me.Q7_SidelitePanel_SideliteSpecialtyGlassName)
                End If
                If (Me.Q8_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", dummyConnection, Me.Q8_SidelitePanel_SideliteGlassFamily)
                End If
                If (Me.Q9_SidelitePanel_SideliteGlassSize Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", dummyConnection, Me.Q9_SidelitePanel_SideliteGlassSize)
                End If
                If (Me.Q12_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", dummyConnection, Me.Q12_SidelitePanel_SideliteGlassMoulding)
                End If
                If (Me.Q13_SidelitePanel_SidelitePanelNeeded Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Panel Needed", dummyConnection, Me.Q13_SidelitePanel_SidelitePanelNeeded)
                End If
            End If
            ' Each answer copy is guarded separately, so one missing question leaves only its own
            ' answer string Nothing and does not stop the others from being filled.
            If (Not (Me.Q6_SidelitePanel_SideliteNovatechGlassName) Is Nothing) Then
                Me.QV6_SidelitePanel_SideliteNovatechGlassNameAnswer = Me.Q6_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
            End If
            If (Not (Me.Q7_SidelitePanel_SideliteSpecialtyGlassName) Is Nothing) Then
                Me.QV7_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Me.Q7_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
            End If
            If (Not (Me.Q8_SidelitePanel_SideliteGlassFamily) Is Nothing) Then
                Me.QV8_SidelitePanel_SideliteGlassFamilyAnswer = Me.Q8_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
            If (Not (Me.Q9_SidelitePanel_SideliteGlassSize) Is Nothing) Then
                Me.QV9_SidelitePanel_SideliteGlassSizeAnswer = Me.Q9_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
            End If
            If (Not (Me.Q12_SidelitePanel_SideliteGlassMoulding) Is Nothing) Then
                Me.QV12_SidelitePanel_SideliteGlassMouldingAnswer = Me.Q12_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            End If
            ' The Sidelite Panel Needed answer is kept as the backend name String and not
            ' converted to a Boolean, so any test of it is a string comparison.
            If (Not (Me.Q13_SidelitePanel_SidelitePanelNeeded) Is Nothing) Then
                Me.QV13_SidelitePanel_SidelitePanelNeededAnswer = Me.Q13_SidelitePanel_SidelitePanelNeeded.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Fills the Unit Type group and its two questions. Here the group and one of its questions
        ''' are both named "Unit Type". In Questions the name is the question's, while in
        ''' FindQuestion the first argument names the group and the second the question within it.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then
                Return
            End If
            Me.Group10_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group10_UnitType) Is Nothing) Then
                ' Direct Set Sidelite Options is read from the Unit Type group, not from Sidelite
                ' Panel, so any lookup for it must name Unit Type as the group.
                Me.Q11_UnitType_DirectSetSideliteOptions = Me.Group10_UnitType.Questions("Direct Set Sidelite Options")
                Me.Q14_UnitType_UnitType = Me.Group10_UnitType.Questions("Unit Type")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q11_UnitType_DirectSetSideliteOptions Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", dummyConnection, Me.Q11_UnitType_DirectSetSideliteOptions)
                End If
                If (Me.Q14_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyConnection, Me.Q14_UnitType_UnitType)
                End If
            End If
            ' With no window group and no parent, both answer strings remain Nothing after this
            ' step.
            If (Not (Me.Q11_UnitType_DirectSetSideliteOptions) Is Nothing) Then
                Me.QV11_UnitType_DirectSetSideliteOptionsAnswer = Me.Q11_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If (Not (Me.Q14_UnitType_UnitType) Is Nothing) Then
                Me.QV14_UnitType_UnitTypeAnswer = Me.Q14_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' The window must be stored before any Init call, because every Init step reads oWindow.
        ''' If the calls came first, each would return early and leave all fields at their defaults.
        ''' InitOtherFields runs first, then the three question steps in group order.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            ' The parameter shares the field's name and hides it inside the constructor, so the
            ' Me. qualifier is what writes the field.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds a window and one Boolean pair. The constructor reads nothing from the window, so both
    ''' flags keep their declared starting values after construction.
    ''' </summary>
    Private Class WindowInfo_WNAE72
        
        Public oWindow As WeltaRia.AWindow
        
        ''' <summary>
        ''' The pair starts as True and False. CF alone could not tell an assigned False from its
        ''' starting False; the separate flag, which starts True, is what tells these apart.
        ''' </summary>
        Public CFNotSet_A73I873Cpto As Boolean = True
        
        Public CF_A73I873Cpto As Boolean
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps a grille application and copies its GAI into iGAI once. A Nothing ga leaves iGAI at 0,
    ''' the Integer default, which a caller cannot tell apart from a real GAI of 0.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE72
        
        Public ga As WeltaRia.AGrilleApp
        
        Public iGAI As Integer
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' This guard lets a Nothing ga leave iGAI at 0 instead of failing on the member
            ' access.
            If (ga Is Nothing) Then
                Return
            End If
            Me.iGAI = ga.GAI
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            MyBase.New
            ' ga must be stored before InitOtherFields runs, because that method reads the field
            ' and not the parameter.
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class
    
    ''' <summary>
    ''' Caches only the Unit Type answer for a window, using the same local-then-parent lookup for
    ''' that single question.
    ''' </summary>
    Private Class WindowInfo_WNAE73
        
        Public oWindow As WeltaRia.AWindow
        
        Public Group1_UnitType As WeltaRia.QuestionGroup
        
        Public Q2_UnitType_UnitType As WeltaRia.Question
        
        Public QV2_UnitType_UnitTypeAnswer As String
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The group and the question share the name "Unit Type". The first lookup is on the
            ' window's groups and the second on that group's questions.
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                Me.Q2_UnitType_UnitType = Me.Group1_UnitType.Questions("Unit Type")
            End If
            ' If the window lacks the group or the group lacks the question, the parent is asked
            ' with the group and question names given separately.
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyConnection, Me.Q2_UnitType_UnitType)
                End If
            End If
            ' The answer stays Nothing when neither the window nor its parent supplies the
            ' question.
            If (Not (Me.Q2_UnitType_UnitType) Is Nothing) Then
                Me.QV2_UnitType_UnitTypeAnswer = Me.Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    
    ''' <summary>
    ''' Adds the window's Shape to the Unit Type answer. InitOtherFields runs before InitQuestions1,
    ''' and each of them checks for a Nothing window on its own.
    ''' </summary>
    Private Class WindowInfo_WNAE79
        
        Public oWindow As WeltaRia.AWindow
        
        ''' <summary>
        ''' Starts as Nothing and keeps that value when the window is Nothing, because
        ''' InitOtherFields returns before reading Shape.
        ''' </summary>
        Public iShape As WeltaRia.WindowTypes = Nothing
        
        
        Public Group1_UnitType As WeltaRia.QuestionGroup
        
        Public Q2_UnitType_UnitType As WeltaRia.Question
        
        Public QV2_UnitType_UnitTypeAnswer As String
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Shape is read once, so a later change to the window's shape is not reflected in
            ' iShape.
            Me.iShape = oWindow.Shape
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                Me.Q2_UnitType_UnitType = Me.Group1_UnitType.Questions("Unit Type")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyConnection, Me.Q2_UnitType_UnitType)
                End If
            End If
            If (Not (Me.Q2_UnitType_UnitType) Is Nothing) Then
                Me.QV2_UnitType_UnitTypeAnswer = Me.Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same fields and steps as WindowInfo_WNAE79. The two are separate types, so an
    ''' instance of one cannot be used where the other is expected.
    ''' </summary>
    Private Class WindowInfo_WNAE80
        
        Public oWindow As WeltaRia.AWindow
        
        Public iShape As WeltaRia.WindowTypes = Nothing
        
        
        Public Group1_UnitType As WeltaRia.QuestionGroup
        
        Public Q2_UnitType_UnitType As WeltaRia.Question
        
        Public QV2_UnitType_UnitTypeAnswer As String
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Like the Unit Type answer, this value is captured only during construction.
            Me.iShape = oWindow.Shape
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                Me.Q2_UnitType_UnitType = Me.Group1_UnitType.Questions("Unit Type")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyConnection, Me.Q2_UnitType_UnitType)
                End If
            End If
            If (Not (Me.Q2_UnitType_UnitType) Is Nothing) Then
                Me.QV2_UnitType_UnitTypeAnswer = Me.Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same layout as WindowInfo_WNAE72 but its own flag pair. The constructor stores only
    ''' the window, and the pair keeps its starting values.
    ''' </summary>
    Private Class WindowInfo_WNAE46
        
        Public oWindow As WeltaRia.AWindow
        
        ''' <summary>
        ''' Starts True while CF_A37I873Cpto starts False, so right after construction the pair
        ''' reads as not yet set.
        ''' </summary>
        Public CFNotSet_A37I873Cpto As Boolean = True
        
        Public CF_A37I873Cpto As Boolean
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
        End Sub
    End Class
    
    ''' <summary>
    ''' Copies GAI exactly as GrilleAppInfo_WNAE72 does; a Nothing ga again leaves iGAI at 0.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE46
        
        Public ga As WeltaRia.AGrilleApp
        
        Public iGAI As Integer
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If (ga Is Nothing) Then
                Return
            End If
            Me.iGAI = ga.GAI
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            MyBase.New
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class
    
    
    ''' <summary>
    ''' Stores only the window; its single flag pair starts with the not-set flag True and the value
    ''' False.
    ''' </summary>
    Private Class WindowInfo_WNAE47
        
        Public oWindow As WeltaRia.AWindow
        
        Public CFNotSet_A38I873Cpto As Boolean = True
        
        Public CF_A38I873Cpto As Boolean
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
        End Sub
    End Class
    
    ''' <summary>
    ''' Same GAI copy as the other grille wrappers, including the early return on a Nothing ga.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE47
        
        Public ga As WeltaRia.AGrilleApp
        
        Public iGAI As Integer
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If (ga Is Nothing) Then
                Return
            End If
            Me.iGAI = ga.GAI
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            MyBase.New
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class
    
    
    ''' <summary>
    ''' Carries two flag pairs and the Mulling Construction Method answer. The pairs share no state,
    ''' so a change to one leaves the other reporting not set.
    ''' </summary>
    Private Class WindowInfo_WNAE48
        
        Public oWindow As WeltaRia.AWindow
        
        Public CFNotSet_A11I517C3 As Boolean = True
        
        Public CF_A11I517C3 As Boolean
        
        ''' <summary>
        ''' This second pair starts in the same state as the first: not-set True and value False.
        ''' </summary>
        Public CFNotSet_A11I517C4 As Boolean = True
        
        Public CF_A11I517C4 As Boolean
        
        Public Group1_UnitType As WeltaRia.QuestionGroup
        
        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The Mulling Construction Method question sits in the Unit Type group. Its answer is
            ' filled independently of the two flag pairs, which construction does not touch.
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                Me.Q2_UnitType_MullingConstructionMethod = Me.Group1_UnitType.Questions("Mulling Construction Method")
            End If
            ' The parent is asked only when the local lookup left the question Nothing.
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_UnitType_MullingConstructionMethod Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", dummyConnection, Me.Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If (Not (Me.Q2_UnitType_MullingConstructionMethod) Is Nothing) Then
                Me.QV2_UnitType_MullingConstructionMethodAnswer = Me.Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    
    ''' <summary>
    ''' Like WindowInfo_WNAE48, but with only the C4 flag pair alongside the Mulling Construction
    ''' Method answer.
    ''' </summary>
    Private Class WindowInfo_WNAE49
        
        Public oWindow As WeltaRia.AWindow
        
        Public CFNotSet_A11I517C4 As Boolean = True
        
        Public CF_A11I517C4 As Boolean
        
        Public Group1_UnitType As WeltaRia.QuestionGroup
        
        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Uses the same group and question names as WindowInfo_WNAE48, so for the same window
            ' both types cache the same answer string.
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group1_UnitType) Is Nothing) Then
                Me.Q2_UnitType_MullingConstructionMethod = Me.Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_UnitType_MullingConstructionMethod Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", dummyConnection, Me.Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If (Not (Me.Q2_UnitType_MullingConstructionMethod) Is Nothing) Then
                Me.QV2_UnitType_MullingConstructionMethodAnswer = Me.Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    
    ''' <summary>
    ''' Caches the window's ProductType, the Sidelite Panel Needed answer and two Unit Type answers.
    ''' The constructor runs InitOtherFields, then InitQuestions1, then InitQuestions2.
    ''' </summary>
    Private Class WindowInfo_WNAE52
        
        Public oWindow As WeltaRia.AWindow
        
        ''' <summary>
        ''' Keeps its initial Nothing when the window is Nothing, because InitOtherFields returns
        ''' before reading ProductType.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
        
        
        Public Group1_SidelitePanel As WeltaRia.QuestionGroup
        
        Public Q2_SidelitePanel_SidelitePanelNeeded As WeltaRia.Question
        
        Public QV2_SidelitePanel_SidelitePanelNeededAnswer As String
        
        Public Group3_UnitType As WeltaRia.QuestionGroup
        
        Public Q4_UnitType_UnitType As WeltaRia.Question
        
        Public QV4_UnitType_UnitTypeAnswer As String
        
        Public Q5_UnitType_DirectSetSideliteOptions As WeltaRia.Question
        
        Public QV5_UnitType_DirectSetSideliteOptionsAnswer As String
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' ProductType is read once, like the answers, so later changes to the window are not
            ' seen here.
            Me.iPType = oWindow.ProductType
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The Sidelite Panel group is looked up separately from the Unit Type group in
            ' InitQuestions2. A window can have one group without the other, and each step handles
            ' its own group.
            Me.Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Not (Me.Group1_SidelitePanel) Is Nothing) Then
                Me.Q2_SidelitePanel_SidelitePanelNeeded = Me.Group1_SidelitePanel.Questions("Sidelite Panel Needed")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_SidelitePanel_SidelitePanelNeeded Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Panel Needed", dummyConnection, Me.Q2_SidelitePanel_SidelitePanelNeeded)
                End If
            End If
            If (Not (Me.Q2_SidelitePanel_SidelitePanelNeeded) Is Nothing) Then
                Me.QV2_SidelitePanel_SidelitePanelNeededAnswer = Me.Q2_SidelitePanel_SidelitePanelNeeded.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' Q4 and Q5 both come from this single group lookup. If the group is missing, each of
            ' them falls back to the parent independently.
            Me.Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group3_UnitType) Is Nothing) Then
                Me.Q4_UnitType_UnitType = Me.Group3_UnitType.Questions("Unit Type")
                Me.Q5_UnitType_DirectSetSideliteOptions = Me.Group3_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q4_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyConnection, Me.Q4_UnitType_UnitType)
                End If
                If (Me.Q5_UnitType_DirectSetSideliteOptions Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", dummyConnection, Me.Q5_UnitType_DirectSetSideliteOptions)
                End If
            End If
            If (Not (Me.Q4_UnitType_UnitType) Is Nothing) Then
                Me.QV4_UnitType_UnitTypeAnswer = Me.Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
            ' Direct Set Sidelite Options can be found when Unit Type is not, and the other way
            ' round, so each answer string is set or left Nothing on its own.
            If (Not (Me.Q5_UnitType_DirectSetSideliteOptions) Is Nothing) Then
                Me.QV5_UnitType_DirectSetSideliteOptionsAnswer = Me.Q5_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    
    ''' <summary>
    ''' Caches the Sidelite Glass Family answer and the Unit Type answer, filled by two steps in
    ''' that order.
    ''' </summary>
    Private Class WindowInfo_WNAE61
        
        Public oWindow As WeltaRia.AWindow
        
        Public Group1_SidelitePanel As WeltaRia.QuestionGroup
        
        Public Q2_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String
        
        Public Group3_UnitType As WeltaRia.QuestionGroup
        
        Public Q4_UnitType_UnitType As WeltaRia.Question
        
        Public QV4_UnitType_UnitTypeAnswer As String
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' A window without a Sidelite Panel group still gets its Unit Type answer from
            ' InitQuestions2, because the steps do not depend on each other.
            Me.Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Not (Me.Group1_SidelitePanel) Is Nothing) Then
                Me.Q2_SidelitePanel_SideliteGlassFamily = Me.Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", dummyConnection, Me.Q2_SidelitePanel_SideliteGlassFamily)
                End If
            End If
            If (Not (Me.Q2_SidelitePanel_SideliteGlassFamily) Is Nothing) Then
                Me.QV2_SidelitePanel_SideliteGlassFamilyAnswer = Me.Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The Unit Type group is looked up again here and not shared with InitQuestions1,
            ' because that step looks up only the Sidelite Panel group.
            Me.Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group3_UnitType) Is Nothing) Then
                Me.Q4_UnitType_UnitType = Me.Group3_UnitType.Questions("Unit Type")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q4_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyConnection, Me.Q4_UnitType_UnitType)
                End If
            End If
            If (Not (Me.Q4_UnitType_UnitType) Is Nothing) Then
                Me.QV4_UnitType_UnitTypeAnswer = Me.Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    
    ''' <summary>
    ''' Caches the Door Glass Family answer and the Unit Type answer, filled by two steps in the
    ''' same local-then-parent way.
    ''' </summary>
    Private Class WindowInfo_WNAE38
        
        Public oWindow As WeltaRia.AWindow
        
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        
        Public Group3_UnitType As WeltaRia.QuestionGroup
        
        Public Q4_UnitType_UnitType As WeltaRia.Question
        
        Public QV4_UnitType_UnitTypeAnswer As String
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' The Door Panel group is read from this window first. Only a missing Door Glass
            ' Family question sends the lookup to the parent.
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Not (Me.Group1_DoorPanel) Is Nothing) Then
                Me.Q2_DoorPanel_DoorGlassFamily = Me.Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", dummyConnection, Me.Q2_DoorPanel_DoorGlassFamily)
                End If
            End If
            If (Not (Me.Q2_DoorPanel_DoorGlassFamily) Is Nothing) Then
                Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Me.Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Return
            End If
            Me.Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not (Me.Group3_UnitType) Is Nothing) Then
                Me.Q4_UnitType_UnitType = Me.Group3_UnitType.Questions("Unit Type")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q4_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", dummyConnection, Me.Q4_UnitType_UnitType)
                End If
            End If
            ' A missing Unit Type question leaves QV4_UnitType_UnitTypeAnswer as Nothing,
            ' regardless of whether Door Glass Family was found.
            If (Not (Me.Q4_UnitType_UnitType) Is Nothing) Then
                Me.QV4_UnitType_UnitTypeAnswer = Me.Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    
    Partial Private Class WindowInfo_WNAE39
        
        ''' <summary>
        ''' Holds the window that InitQuestions1 reads from. A Nothing window leaves every field in
        ''' this class at Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        
        Public Group1_Screen As WeltaRia.QuestionGroup
        
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        
        Public QV2_Screen_ScreenOptionAnswer As String
        
        ''' <summary>
        ''' InitQuestions1 does not touch this group, its question or its answer field.
        ''' </summary>
        Public Group3_UnitType As WeltaRia.QuestionGroup
        
        Public Q4_UnitType_UnitType As WeltaRia.Question
        
        Public QV4_UnitType_UnitTypeAnswer As String
        
        ''' <summary>
        ''' Fills only the Screen group, the Screen Option question and its answer string, using the
        ''' same early return on a Nothing window and the same parent fallback.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Return
            End If
            ' If the window has no Screen group, the parent is asked for Screen Option by group
            ' and question name.
            Me.Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Not (Me.Group1_Screen) Is Nothing) Then
                Me.Q2_Screen_ScreenOption = Me.Group1_Screen.Questions("Screen Option")
            End If
            If (Not (oWindow.ParentWindow) Is Nothing) Then
                Dim dummyConnection As WeltaRia.QuestionGroup = Nothing
                If (Me.Q2_Screen_ScreenOption Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", dummyConnection, Me.Q2_Screen_ScreenOption)
                End If
            End If
            ' The answer is copied only when some question was found, so without one
            ' QV2_Screen_ScreenOptionAnswer stays Nothing.
            If (Not (Me.Q2_Screen_ScreenOption) Is Nothing) Then
                Me.QV2_Screen_ScreenOptionAnswer = Me.Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub
        
    End Class
    
End Class
