' Caches per-window and per-grille-application questionnaire data for this part of
' GeneratedScript_BillOfMaterials. Each nested class takes an AWindow or AGrilleApp in its
' constructor and looks up named question groups and questions on it. For windows, any question
' not found locally is looked up on the parent window. Each class stores both the Question object
' and its current backend answer name in public fields. All lookups run once, inside the
' constructor, in a fixed order of Init calls. Any missing window, group or question leaves the
' matching fields at their defaults.
Imports WeltaRia
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Common
Imports WeltaRia.PKUtility

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Holds the "Panel Needed" question of the "Door Panel" group and the "Unit Type" question of
    ''' the "Unit Type" group for one window, each paired with the backend answer name it had when
    ''' the instance was built.
    ''' </summary>
    Private Class WindowInfo_WNAE30
        ''' <summary>
        ''' The window every lookup starts from; when it is Nothing, both Init methods return at
        ''' once and all other fields stay Nothing.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_PanelNeeded As Question
        ''' <summary>
        ''' Snapshot string taken once in the constructor; changing the answer on the question
        ''' afterwards does not update it, so a new instance is needed to see a new answer.
        ''' </summary>
        Public QV2_DoorPanel_PanelNeededAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Guard so the group lookup below never runs against a missing window.
            If oWindow Is Nothing Then Return

            ' Local lookup comes first; if this window has no "Door Panel" group, the question
            ' stays Nothing here and the parent lookup below gets its chance.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_PanelNeeded = Group1_DoorPanel.Questions("Panel Needed")
            End If
            ' The parent fallback runs only when a parent exists and the local lookup found
            ' nothing, so a question on the window itself takes priority over the parent's.
            ' Example: a window with no "Door Panel" group whose parent has "Panel Needed"
            ' answered ends up holding the parent's question and its answer.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Receives the group found on the parent, but only the question is kept;
                ' Group1_DoorPanel still holds the local result (possibly Nothing).
                Dim oDummy1 As QuestionGroup = Nothing
                If Q2_DoorPanel_PanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", oDummy1, Q2_DoorPanel_PanelNeeded)
            End If
            ' When neither the window nor its parent supplies the question, the answer string
            ' stays Nothing rather than becoming an empty string, so readers must test for
            ' Nothing.
            If Q2_DoorPanel_PanelNeeded IsNot Nothing Then
                QV2_DoorPanel_PanelNeededAnswer = Q2_DoorPanel_PanelNeeded.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' Same local-then-parent pattern as InitQuestions1, applied to the "Unit Type"
            ' question of the "Unit Type" group.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy2 As QuestionGroup = Nothing
                ' Parent lookup for "Unit Type" happens only when the local group or question was
                ' absent.
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oDummy2, Q4_UnitType_UnitType)
            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before the Init calls, because each one reads oWindow and
            ' returns early when it is Nothing.
            Me.oWindow = oWindow
            ' The two Init methods write separate fields, so swapping their order would not change
            ' the result.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Reads the same two questions as WindowInfo_WNAE30 but in the opposite order, so the
    ''' numbering differs: index 2 is "Unit Type" and index 4 is "Panel Needed".
    ''' </summary>
    Private Class WindowInfo_WNAE31
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_PanelNeeded As Question
        Public QV4_DoorPanel_PanelNeededAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy1 As QuestionGroup = Nothing
                ' Falls back to the parent only for a question missing locally; the group returned
                ' by the parent is discarded.
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oDummy1, Q2_UnitType_UnitType)
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group3_DoorPanel IsNot Nothing Then
                Q4_DoorPanel_PanelNeeded = Group3_DoorPanel.Questions("Panel Needed")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy2 As QuestionGroup = Nothing
                ' Same fallback for "Panel Needed"; if the parent also lacks it,
                ' QV4_DoorPanel_PanelNeededAnswer remains Nothing.
                If Q4_DoorPanel_PanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", oDummy2, Q4_DoorPanel_PanelNeeded)
            End If
            If Q4_DoorPanel_PanelNeeded IsNot Nothing Then
                QV4_DoorPanel_PanelNeededAnswer = Q4_DoorPanel_PanelNeeded.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Both lookups depend only on oWindow, so either may run first.
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Same lookups and field layout as WindowInfo_WNAE31, with its own numbering of "Unit Type" at
    ''' index 2 and "Panel Needed" at index 4.
    ''' </summary>
    Private Class WindowInfo_WNAE32
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_PanelNeeded As Question
        Public QV4_DoorPanel_PanelNeededAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy1 As QuestionGroup = Nothing
                ' The "Unit Type" group and question share the same name, so both strings passed
                ' here are "Unit Type".
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oDummy1, Q2_UnitType_UnitType)
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group3_DoorPanel IsNot Nothing Then
                Q4_DoorPanel_PanelNeeded = Group3_DoorPanel.Questions("Panel Needed")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy2 As QuestionGroup = Nothing
                If Q4_DoorPanel_PanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", oDummy2, Q4_DoorPanel_PanelNeeded)
            End If
            If Q4_DoorPanel_PanelNeeded IsNot Nothing Then
                QV4_DoorPanel_PanelNeededAnswer = Q4_DoorPanel_PanelNeeded.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            ' Runs both passes in order; with a Nothing window, each returns immediately.
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Reads "Door Glass Family" from the "Door Panel" group in place of "Panel Needed", plus the
    ''' "Unit Type" question; WindowInfo_WNAE37 and WindowInfo_WNAE18 carry the same fields and
    ''' lookups.
    ''' </summary>
    Private Class WindowInfo_WNAE36
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy1 As QuestionGroup = Nothing
                ' Example: if this window's "Door Panel" group exists but has no "Door Glass
                ' Family" question, the question and its answer come from the parent window's
                ' "Door Panel" group.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oDummy1, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy2 As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oDummy2, Q4_UnitType_UnitType)
            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Same fields and lookup order as WindowInfo_WNAE36: "Door Glass Family" first, "Unit Type"
    ''' second.
    ''' </summary>
    Private Class WindowInfo_WNAE37
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy1 As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oDummy1, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy2 As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oDummy2, Q4_UnitType_UnitType)
            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Same fields and lookup order as WindowInfo_WNAE36 and WindowInfo_WNAE37.
    ''' </summary>
    Private Class WindowInfo_WNAE18
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy1 As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oDummy1, Q2_DoorPanel_DoorGlassFamily)
            End If
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy2 As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oDummy2, Q4_UnitType_UnitType)
            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Holds only the window and a pair of Boolean flags; the constructor performs no lookups.
    ''' </summary>
    Private Class WindowInfo_WNAE19
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True while its partner CF_A18I873Cpto starts False. Nothing in this class writes
        ''' either flag, so any reader sees these starting values until a caller assigns them.
        ''' </summary>
        Public CFNotSet_A18I873Cpto As Boolean = True
        Public CF_A18I873Cpto As Boolean

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class


    ''' <summary>
    ''' Captures the GAI value of one grille application when the instance is built.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE19
        Public ga As AGrilleApp
        ''' <summary>
        ''' Stays 0 when the constructor receives Nothing, because InitOtherFields returns before
        ''' reading GAI.
        ''' </summary>
        Public iGAI As Int32

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' The widest window cache here: nine "Door Panel" questions, two "Sidelite Panel" questions
    ''' and two "Unit Type" questions, plus the window's product type and the GPI of its grille
    ''' pattern.
    ''' </summary>
    Private Class WindowInfo_WNAE20
        Public oWindow As AWindow
        ''' <summary>
        ''' Keeps the initial 0 when no window is supplied, because InitOtherFields returns before
        ''' assigning it.
        ''' </summary>
        Public iPType As ProductTypes = 0           ' ProductType
        ''' <summary>
        ''' Assigned only when a grille pattern is found; otherwise it stays 0.
        ''' </summary>
        Public iGPI As Int32
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_StandardGlazingMethod As Question
        Public QV3_DoorPanel_StandardGlazingMethodAnswer As String
        Public Q4_DoorPanel_NovatechGlassName As Question
        Public QV4_DoorPanel_NovatechGlassNameAnswer As String
        Public Q5_DoorPanel_SpecialtyGlassName As Question
        Public QV5_DoorPanel_SpecialtyGlassNameAnswer As String
        Public Q9_DoorPanel_GlassMoulding As Question
        Public QV9_DoorPanel_GlassMouldingAnswer As String
        Public Q10_DoorPanel_StandardGlazingType As Question
        Public QV10_DoorPanel_StandardGlazingTypeAnswer As String
        Public Q13_DoorPanel_GlassSize As Question
        Public QV13_DoorPanel_GlassSizeAnswer As String
        Public Q14_DoorPanel_EnergeticGlass As Question
        Public QV14_DoorPanel_EnergeticGlassAnswer As String
        Public Q16_DoorPanel_PanelNeeded As Question
        Public QV16_DoorPanel_PanelNeededAnswer As String
        Public Group6_SidelitePanel As QuestionGroup
        Public Q7_SidelitePanel_SideliteNovatechGlassName As Question
        Public QV7_SidelitePanel_SideliteNovatechGlassNameAnswer As String
        Public Q8_SidelitePanel_SideliteSpecialtyGlassName As Question
        Public QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer As String
        Public Group11_UnitType As QuestionGroup
        Public Q12_UnitType_CommodityDoor As Question
        Public QV12_UnitType_CommodityDoorAnswer As String
        Public Q17_UnitType_UnitType As Question
        Public QV17_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
            ' The pattern lookup may return Nothing, which is checked before reading GPI.
            Dim oGrillePatternTemp As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent()
            If oGrillePatternTemp IsNot Nothing Then
                iGPI = oGrillePatternTemp.GPI
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' One group lookup feeds all nine question lookups. If the window lacks the group, all
            ' nine stay Nothing locally and each is then sought on the parent on its own.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions("Standard Glazing Method")
                Q4_DoorPanel_NovatechGlassName = Group1_DoorPanel.Questions("Novatech Glass Name")
                Q5_DoorPanel_SpecialtyGlassName = Group1_DoorPanel.Questions("Specialty Glass Name")
                Q9_DoorPanel_GlassMoulding = Group1_DoorPanel.Questions("Glass Moulding")
                Q10_DoorPanel_StandardGlazingType = Group1_DoorPanel.Questions("Standard Glazing Type")
                Q13_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
                Q14_DoorPanel_EnergeticGlass = Group1_DoorPanel.Questions("Energetic Glass")
                Q16_DoorPanel_PanelNeeded = Group1_DoorPanel.Questions("Panel Needed")
            End If
            ' Each question is tested separately, so one window can mix local and parent
            ' questions. Example: if the local group has "Glass Size" but not "Glass Moulding",
            ' Q13 stays local while Q9 comes from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One discard variable serves all nine calls; each call may overwrite the group
                ' left by the one before, and the value is never read.
                Dim oDummy1 As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oDummy1, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", oDummy1, Q3_DoorPanel_StandardGlazingMethod)
                If Q4_DoorPanel_NovatechGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Novatech Glass Name", oDummy1, Q4_DoorPanel_NovatechGlassName)
                If Q5_DoorPanel_SpecialtyGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Specialty Glass Name", oDummy1, Q5_DoorPanel_SpecialtyGlassName)
                If Q9_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", oDummy1, Q9_DoorPanel_GlassMoulding)
                If Q10_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", oDummy1, Q10_DoorPanel_StandardGlazingType)
                If Q13_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", oDummy1, Q13_DoorPanel_GlassSize)
                If Q14_DoorPanel_EnergeticGlass Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Energetic Glass", oDummy1, Q14_DoorPanel_EnergeticGlass)
                If Q16_DoorPanel_PanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", oDummy1, Q16_DoorPanel_PanelNeeded)
            End If
            ' Answers are read only after both lookup steps, so each string reflects whichever
            ' question, local or parent, was finally chosen.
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
            If Q10_DoorPanel_StandardGlazingType IsNot Nothing Then
                QV10_DoorPanel_StandardGlazingTypeAnswer = Q10_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            End If
            If Q13_DoorPanel_GlassSize IsNot Nothing Then
                QV13_DoorPanel_GlassSizeAnswer = Q13_DoorPanel_GlassSize.CurrentAnswerBackendName
            End If
            If Q14_DoorPanel_EnergeticGlass IsNot Nothing Then
                QV14_DoorPanel_EnergeticGlassAnswer = Q14_DoorPanel_EnergeticGlass.CurrentAnswerBackendName
            End If
            If Q16_DoorPanel_PanelNeeded IsNot Nothing Then
                QV16_DoorPanel_PanelNeededAnswer = Q16_DoorPanel_PanelNeeded.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' Sidelite lookups follow the same pattern and do not depend on the door panel fields
            ' set in InitQuestions1.
            Group6_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group6_SidelitePanel IsNot Nothing Then
                Q7_SidelitePanel_SideliteNovatechGlassName = Group6_SidelitePanel.Questions("Sidelite Novatech Glass Name")
                Q8_SidelitePanel_SideliteSpecialtyGlassName = Group6_SidelitePanel.Questions("Sidelite Specialty Glass Name")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy2 As QuestionGroup = Nothing
                If Q7_SidelitePanel_SideliteNovatechGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Novatech Glass Name", oDummy2, Q7_SidelitePanel_SideliteNovatechGlassName)
                If Q8_SidelitePanel_SideliteSpecialtyGlassName Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Specialty Glass Name", oDummy2, Q8_SidelitePanel_SideliteSpecialtyGlassName)
            End If
            If Q7_SidelitePanel_SideliteNovatechGlassName IsNot Nothing Then
                QV7_SidelitePanel_SideliteNovatechGlassNameAnswer = Q7_SidelitePanel_SideliteNovatechGlassName.CurrentAnswerBackendName
            End If
            If Q8_SidelitePanel_SideliteSpecialtyGlassName IsNot Nothing Then
                QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer = Q8_SidelitePanel_SideliteSpecialtyGlassName.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            ' "Commodity Door" and "Unit Type" share a single group lookup and a single parent
            ' fallback pass.
            Group11_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group11_UnitType IsNot Nothing Then
                Q12_UnitType_CommodityDoor = Group11_UnitType.Questions("Commodity Door")
                Q17_UnitType_UnitType = Group11_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oDummy3 As QuestionGroup = Nothing
                ' A local "Unit Type" group that holds only one of the two questions still sends
                ' the other to the parent.
                If Q12_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", oDummy3, Q12_UnitType_CommodityDoor)
                If Q17_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oDummy3, Q17_UnitType_UnitType)
            End If
            If Q12_UnitType_CommodityDoor IsNot Nothing Then
                QV12_UnitType_CommodityDoorAnswer = Q12_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If
            If Q17_UnitType_UnitType IsNot Nothing Then
                QV17_UnitType_UnitTypeAnswer = Q17_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields runs first. It and the three question passes each check oWindow
            ' themselves, and none reads a field that another sets, so their order does not affect
            ' the results.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class


    ''' <summary>
    ''' Unlike the window classes, this reads its question straight from ga.Questions, with no group
    ''' and no parent fallback.
    ''' </summary>
    Private Class GrilleAppInfo_WNAE20
        Public ga As AGrilleApp
        Public iGAI As Int32
        Public Q15_ga_GrilleColor As Question
        Public QV15_ga_GrilleColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If ga Is Nothing Then Return

            ' If the grille application has no "Grille Color" question, both the question and its
            ' answer stay Nothing.
            Q15_ga_GrilleColor = ga.Questions("Grille Color")
            If Q15_ga_GrilleColor IsNot Nothing Then
                QV15_ga_GrilleColorAnswer = Q15_ga_GrilleColor.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            ' iGAI is set before the question lookup; both steps are skipped when ga is Nothing.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    Partial Private Class WindowInfo_WNAE21
        ''' <summary>
        ''' Declares slots for the "Frame" group's question and for the "Unit Type" question of one
        ''' window, following the same question and answer pairing as the other window caches.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Copies the window's Shape into iShape; skipped when there is no window, so iShape
            ' then keeps whatever value it already had.
            iShape = oWindow.Shape
        End Sub

    End Class


End Class
