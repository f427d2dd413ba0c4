' Builds small per-window snapshot objects for the bill-of-materials script, each tied to one
' AWindow and filled entirely in its constructor. Each class looks up named questions inside named
' question groups of its window and caches the current backend answer name as a plain string. Some
' also copy the product type, series ID or grille-pattern value. When a question is missing
' locally, the lookup falls back to the parent window's FindQuestion. With a Nothing window, every
' Init method returns at once and all fields keep their defaults.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Snapshot for door and sidelite glazing plus the direct-set sidelite option. It holds three
    ''' groups, five questions and their answer strings, and it also copies the product type. All
    ''' fields are public, so other code reads them directly after construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE473
        ''' <summary>
        ''' Must be assigned before any Init method runs, because every Init method checks it first
        ''' and returns without doing anything when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copies the window's product type into iPType. Without a window, iPType keeps its initial
        ''' value.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType

        End Sub
        ''' <summary>
        ''' Although it is declared after InitOtherFields, field initializers run before the
        ''' constructor body. Setting it to Nothing here therefore cannot overwrite the value
        ''' InitOtherFields stores.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Stays Nothing when the question is found neither on the window nor on its parent. A
        ''' Nothing value here means "no question", not an empty answer.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q5_DoorPanel_StandardGlazingType As Question
        Public QV5_DoorPanel_StandardGlazingTypeAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Q6_SidelitePanel_SideliteStandardGlazingType As Question
        Public QV6_SidelitePanel_SideliteStandardGlazingTypeAnswer As String
        Public Group7_UnitType As QuestionGroup
        Public Q8_UnitType_DirectSetSideliteOptions As Question
        Public QV8_UnitType_DirectSetSideliteOptionsAnswer As String
        ''' <summary>
        ''' Resolves the Door Panel questions in two stages: first by name in the window's own Door
        ''' Panel group, then through ParentWindow.FindQuestion for any that are still Nothing. Only
        ''' after both stages does it copy the answers. Example: the window has no Door Panel group
        ''' but its parent has Door Glass Family. Group1_DoorPanel stays Nothing, Q2 comes from the
        ''' parent, and QV2 gets the parent's backend answer name.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' The Nothing checks that follow treat a missing group or question as a Nothing result
            ' rather than a stop.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
                Q5_DoorPanel_StandardGlazingType = Group1_DoorPanel.Questions.Item("Standard Glazing Type")
            End If

            ' The parent is consulted only for questions the local lookup left unset, so a
            ' question on the window itself always takes precedence over the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Holds the group argument FindQuestion needs. Its value is never read afterwards,
                ' so the group field keeps whatever the local lookup produced even when the
                ' question comes from the parent.
                Dim Temp As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Temp, Q2_DoorPanel_DoorGlassFamily)
                If Q5_DoorPanel_StandardGlazingType Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", Temp, Q5_DoorPanel_StandardGlazingType)
            End If

            ' The backend answer name is read once here. A later change to the question's answer
            ' does not update this cached string.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

            If Q5_DoorPanel_StandardGlazingType IsNot Nothing Then QV5_DoorPanel_StandardGlazingTypeAnswer = Q5_DoorPanel_StandardGlazingType.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Same two-stage lookup as InitQuestions1, but for the Sidelite Panel group and its glass
        ''' family and standard glazing type questions.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
                Q6_SidelitePanel_SideliteStandardGlazingType = Group3_SidelitePanel.Questions.Item("Sidelite Standard Glazing Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Temp, Q4_SidelitePanel_SideliteGlassFamily)
                If Q6_SidelitePanel_SideliteStandardGlazingType Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", Temp, Q6_SidelitePanel_SideliteStandardGlazingType)
            End If

            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

            If Q6_SidelitePanel_SideliteStandardGlazingType IsNot Nothing Then QV6_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q6_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Same two-stage lookup for the single Unit Type question about direct-set sidelite
        ''' options.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            Group7_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group7_UnitType IsNot Nothing Then
                Q8_UnitType_DirectSetSideliteOptions = Group7_UnitType.Questions.Item("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q8_UnitType_DirectSetSideliteOptions Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Temp, Q8_UnitType_DirectSetSideliteOptions)
            End If

            If Q8_UnitType_DirectSetSideliteOptions IsNot Nothing Then QV8_UnitType_DirectSetSideliteOptionsAnswer = Q8_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Stores the window first, then runs InitOtherFields and the three question initializers.
        ''' The question methods do not depend on one another, so their relative order only affects
        ''' which lookups happen first.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Reduced variant holding only the door and sidelite glass family questions plus the product
    ''' type. It has no glazing-type or unit-type lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE688
        Public oWindow As AWindow
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType

        End Sub
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            ' Parent fallback happens only when the window has a parent and the local Door Panel
            ' lookup left the question unset.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Temp, Q2_DoorPanel_DoorGlassFamily)
            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Temp, Q4_SidelitePanel_SideliteGlassFamily)
            End If

            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Same sequence as the larger variant: window, product type, then the two question
        ''' lookups.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door glass family, sidelite glass family and direct-set sidelite option lookups without any
    ''' product-type copy. This class therefore has no InitOtherFields.
    ''' </summary>
    Private Class WindowInfo_WNAIE578
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Temp, Q2_DoorPanel_DoorGlassFamily)
            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Temp, Q4_SidelitePanel_SideliteGlassFamily)
            End If

            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

        End Sub
        <JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            ' In this class the Unit Type group and its question carry the numbers 5 and 6 instead
            ' of 7 and 8. The lookup itself is identical.
            Group5_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group5_UnitType IsNot Nothing Then
                Q6_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions.Item("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Temp, Q6_UnitType_DirectSetSideliteOptions)
            End If

            If Q6_UnitType_DirectSetSideliteOptions IsNot Nothing Then QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Only question initializers run here, because no non-question field needs filling.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Minimal variant with just the two glass family questions and no other window data.
    ''' </summary>
    Private Class WindowInfo_WNAIE26
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Temp, Q2_DoorPanel_DoorGlassFamily)
            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Temp, Q4_SidelitePanel_SideliteGlassFamily)
            End If

            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Both lookups run in order. With a Nothing window all six fields remain Nothing.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the product type and a single Door Panel question about standard glass strength.
    ''' </summary>
    Private Class WindowInfo_WNAIE471
        Public oWindow As AWindow
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType

        End Sub
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_StandardGlassStrength As Question
        Public QV2_DoorPanel_StandardGlassStrengthAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_StandardGlassStrength = Group1_DoorPanel.Questions.Item("Standard Glass Strength")
            End If

            ' The parent is searched under the same group and question names used for the local
            ' lookup.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q2_DoorPanel_StandardGlassStrength Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glass Strength", Temp, Q2_DoorPanel_StandardGlassStrength)
            End If

            ' When the question exists but has no current answer, this field receives whatever
            ' CurrentAnswerBackendName returns in that case.
            If Q2_DoorPanel_StandardGlassStrength IsNot Nothing Then QV2_DoorPanel_StandardGlassStrengthAnswer = Q2_DoorPanel_StandardGlassStrength.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Product type is copied before the question lookup. Neither step depends on the other.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields and lookup names as WindowInfo_WNAIE578, so instances of the two classes
    ''' are filled identically from the same window.
    ''' </summary>
    Private Class WindowInfo_WNAIE574
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Temp, Q2_DoorPanel_DoorGlassFamily)
            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Temp, Q4_SidelitePanel_SideliteGlassFamily)
            End If

            If Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

        End Sub
        <JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            Group5_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group5_UnitType IsNot Nothing Then
                Q6_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions.Item("Direct Set Sidelite Options")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Temp, Q6_UnitType_DirectSetSideliteOptions)
            End If

            If Q6_UnitType_DirectSetSideliteOptions IsNot Nothing Then QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Runs the three question initializers in sequence with no product-type step.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Glazing-moulding snapshot in which the Sidelite Panel group is resolved first, as group 1,
    ''' and the Door Panel group second, as group 3. Each group supplies a moulding question and a
    ''' glass family question.
    ''' </summary>
    Private Class WindowInfo_WNAIE480
        Public oWindow As AWindow
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType

        End Sub
        Public iPType As ProductTypes = Nothing
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassMoulding As Question
        Public QV2_SidelitePanel_SideliteGlassMouldingAnswer As String
        Public Q6_SidelitePanel_SideliteGlassFamily As Question
        Public QV6_SidelitePanel_SideliteGlassFamilyAnswer As String
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_GlassMoulding As Question
        Public QV4_DoorPanel_GlassMouldingAnswer As String
        Public Q5_DoorPanel_DoorGlassFamily As Question
        Public QV5_DoorPanel_DoorGlassFamilyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                ' Sidelite questions use sidelite-specific names, while the door group uses plain
                ' "Glass Moulding". The two names are not interchangeable.
                Q2_SidelitePanel_SideliteGlassMoulding = Group1_SidelitePanel.Questions.Item("Sidelite Glass Moulding")
                Q6_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' One Temp serves both FindQuestion calls. That is harmless because neither call's
                ' group result is read.
                Dim Temp As QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassMoulding Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", Temp, Q2_SidelitePanel_SideliteGlassMoulding)
                If Q6_SidelitePanel_SideliteGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", Temp, Q6_SidelitePanel_SideliteGlassFamily)
            End If

            If Q2_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then QV2_SidelitePanel_SideliteGlassMouldingAnswer = Q2_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName

            If Q6_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV6_SidelitePanel_SideliteGlassFamilyAnswer = Q6_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' Door Panel is looked up again here, independently of any other class, because each
            ' class keeps its own group references.
            Group3_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group3_DoorPanel IsNot Nothing Then
                Q4_DoorPanel_GlassMoulding = Group3_DoorPanel.Questions.Item("Glass Moulding")
                Q5_DoorPanel_DoorGlassFamily = Group3_DoorPanel.Questions.Item("Door Glass Family")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q4_DoorPanel_GlassMoulding Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", Temp, Q4_DoorPanel_GlassMoulding)
                If Q5_DoorPanel_DoorGlassFamily Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", Temp, Q5_DoorPanel_DoorGlassFamily)
            End If

            If Q4_DoorPanel_GlassMoulding IsNot Nothing Then QV4_DoorPanel_GlassMouldingAnswer = Q4_DoorPanel_GlassMoulding.CurrentAnswerBackendName

            If Q5_DoorPanel_DoorGlassFamily IsNot Nothing Then QV5_DoorPanel_DoorGlassFamilyAnswer = Q5_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Product type first, then the sidelite lookups, then the door lookups.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only the window's series ID. No questions are involved.
    ''' </summary>
    Private Class WindowInfo_WNAIE872
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' Series ID stays 0 when no window was supplied, because the early return skips this
            ' assignment.
            iSeriesID = oWindow.SeriesID

        End Sub
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Copies the series ID and a grille-pattern value, and looks up the Glass group's Glazing
    ''' Method question. It also holds a flag pair about the assembly name.
    ''' </summary>
    Private Class WindowInfo_WNAIE470
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iGPI As Integer
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID

            ' The pattern comes from this window or its parent. When neither has one, pp is
            ' Nothing and iGPI keeps its default of 0.
            Dim pp As AGrillePattern = oWindow.GetGrillePatternFromThisOrParent
            If pp IsNot Nothing Then iGPI = pp.GPI

        End Sub
        ''' <summary>
        ''' Starts True while its paired CF_ field keeps the default False. No method in this class
        ''' assigns either field, so after construction they still hold these initial values.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        ''' <summary>
        ''' Same two-stage lookup applied to the Glass group's Glazing Method question. QV2 stays
        ''' Nothing if neither the window nor its parent has the question.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_Glass = oWindow.QuestionGroups.Item("Glass")
            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions.Item("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim Temp As QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Temp, Q2_Glass_GlazingMethod)
            End If

            If Q2_Glass_GlazingMethod IsNot Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub
        ''' <summary>
        ''' Series ID and grille value are copied before the glazing-method lookup.
        ''' </summary>
        <JitInPKCaching()> Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIE251
        ''' <summary>
        ''' Window whose series ID InitOtherFields copies. While it is Nothing, that method leaves
        ''' iSeriesID at 0.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Copies the series ID only. Unlike WindowInfo_WNAIE470, this declaration has no
        ''' grille-pattern step.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID

        End Sub
        ''' <summary>
        ''' Holds the same assembly-name flag as WindowInfo_WNAIE470 but without the paired
        ''' CFNotSet_ field. Nothing in this declaration assigns it, so it stays False.
        ''' </summary>
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        ''' <summary>
        ''' The Glass group, question and answer fields mirror WindowInfo_WNAIE470 by name and type.
        ''' No method in this declaration fills them.
        ''' </summary>
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
    End Class

End Class
