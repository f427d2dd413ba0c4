' Builds snapshot objects for bill-of-materials scripting: each nested class takes an AWindow in
' its constructor and copies selected values from it into public fields, such as a series ID or
' product type, named question groups, their questions, and each question's current backend answer
' name or float value. Each question lookup first tries the window's own group by name. When that
' yields nothing and the window has a parent, it asks the parent window's FindQuestion with the
' same group and question names. Answers are read only after both lookups, and only once, during
' construction. A Nothing window leaves every field at its declared default.
Imports WeltaRia
Imports System.Math

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPE561

        ''' <summary>
        ''' Resolves the "Operating Panel (Exterior View)" question in three steps: the window's own
        ''' "Unit Type" group, then the parent window, then a read of the answer. Nothing is written
        ''' when the window is Nothing, so the fields keep whatever values they held before.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' A window built without a window stays empty. The group, the question and the answer
            ' all remain Nothing rather than raising an error here.
            If (oWindow Is Nothing) Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            ' The Nothing check covers a window that has no "Unit Type" group. In that case the
            ' question stays unset until the parent fallback below.
            If (Not Group1_UnitType Is Nothing) Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            ' The parent fallback runs only when a parent exists. A top-level window whose own
            ' group lacks the question leaves it Nothing, and its answer is then never read.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' The code relies on FindQuestion filling the question field from the parent's
                ' matching group and question names. The test on the field keeps a question
                ' already found locally from being replaced by the parent's copy.
                If (Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If

            ' The answer is read after the parent fallback, so a question inherited from the
            ' parent still supplies its current backend answer name. If neither lookup found it,
            ' the answer string stays Nothing.
            If (Not Q2_UnitType_OperatingPanelExteriorView Is Nothing) Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored before InitQuestions1 runs because every lookup reads oWindow.
        ''' Reversing these two lines would make the guard see Nothing and skip all lookups.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the "Screen Option" answer from the "Screen" group. The same
    ''' lookup-then-parent-then-read sequence appears in several classes below, and each class holds
    ''' its own copies of the fields.
    ''' </summary>
    Private Class WindowInfo_WNPE562
        Public oWindow As AWindow
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        ''' <summary>
        ''' Holds the backend name of the selected answer, not the question object. It is Nothing
        ''' when the question was found in neither the window nor its parent.
        ''' </summary>
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Not Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            ' A window whose "Screen" group exists but lacks "Screen Option" also falls through to
            ' the parent here, because the test is on the question, not on the group.
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' oGroup is a throwaway local passed into FindQuestion. Only the question field is
                ' kept afterwards.
                If (Q2_Screen_ScreenOption Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
            End If

            If (Not Q2_Screen_ScreenOption Is Nothing) Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the window's SeriesID and asks no questions. With a Nothing window, iSeriesID
    ''' stays 0, the Integer default.
    ''' </summary>
    Private Class WindowInfo_WNPE565
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            ' SeriesID is copied once, so a later change to the window's series is not reflected
            ' in iSeriesID.
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Combines the series capture with the "Screen Option" lookup. The two init methods write
    ''' separate fields and each reads only oWindow.
    ''' </summary>
    Private Class WindowInfo_WNPE566
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            ' This lookup starts from the same "Screen" group name as the other screen classes.
            ' The class keeps its own Group1_Screen field, which is not shared with them.
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Not Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Screen_ScreenOption Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
            End If

            If (Not Q2_Screen_ScreenOption Is Nothing) Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs InitOtherFields before InitQuestions1. Neither method reads a field the other sets,
        ''' so each completes independently, and each returns early on a Nothing window.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Gathers the series ID, the "Unit Type" answer and four "Frame" questions: three text answers
    ''' and one numeric width. The frame lookups are split into a second init method.
    ''' </summary>
    Private Class WindowInfo_WNPE554
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The constructor leaves this pair at its initial values: the not-set flag True and the
        ''' flag itself False.
        ''' </summary>
        Public CFNotSet_AcI1062Cregular As Boolean = True
        Public CF_AcI1062Cregular As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_LumaExtensionMaterial As Question
        Public QV4_Frame_LumaExtensionMaterialAnswer As String
        Public Q5_Frame_JambWidth As Question
        Public QV5_Frame_JambWidthAnswer As String
        Public Q6_Frame_OtherJambExtensionWidth As Question
        Public QV6_Frame_OtherJambExtensionWidthAnswer As String
        Public Q7_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 and stays -1 when "Custom Jamb Overall Width" is found neither locally nor
        ''' on the parent. For example, a window whose "Frame" group lacks it and which has no
        ''' parent keeps -1 here.
        ''' </summary>
        Public QV7_Frame_CustomJambOverallWidthFloatValue As Single = -1

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group1_UnitType Is Nothing) Then
                ' The group and the question share the name "Unit Type", so both strings are
                ' passed as "Unit Type" in the parent fallback as well.
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_UnitType_UnitType Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q2_UnitType_UnitType)
            End If

            If (Not Q2_UnitType_UnitType Is Nothing) Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Fetches four "Frame" questions in one pass once the group is found. Any of them may
        ''' still be Nothing if the group does not contain that name, which the per-question parent
        ''' checks below handle one by one.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group3_Frame Is Nothing) Then
                Q4_Frame_LumaExtensionMaterial = Group3_Frame.Questions("Luma Extension Material")
                Q5_Frame_JambWidth = Group3_Frame.Questions("Jamb Width")
                Q6_Frame_OtherJambExtensionWidth = Group3_Frame.Questions("Other Jamb Extension Width")
                Q7_Frame_CustomJambOverallWidthFreeNumeric = Group3_Frame.Questions("Custom Jamb Overall Width")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' One oGroup variable is reused for every parent lookup in this block. Whatever
                ' one FindQuestion call leaves in it is what the next call receives.
                Dim oGroup As QuestionGroup = Nothing
                ' Each question gets its own fallback test. If, say, "Jamb Width" exists locally
                ' but "Luma Extension Material" does not, only the latter is looked up on the
                ' parent.
                If (Q4_Frame_LumaExtensionMaterial Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", oGroup, Q4_Frame_LumaExtensionMaterial)
                If (Q5_Frame_JambWidth Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oGroup, Q5_Frame_JambWidth)
                If (Q6_Frame_OtherJambExtensionWidth Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oGroup, Q6_Frame_OtherJambExtensionWidth)
                If (Q7_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oGroup, Q7_Frame_CustomJambOverallWidthFreeNumeric)
            End If

            If (Not Q4_Frame_LumaExtensionMaterial Is Nothing) Then
                QV4_Frame_LumaExtensionMaterialAnswer = Q4_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
            If (Not Q5_Frame_JambWidth Is Nothing) Then
                QV5_Frame_JambWidthAnswer = Q5_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If (Not Q6_Frame_OtherJambExtensionWidth Is Nothing) Then
                QV6_Frame_OtherJambExtensionWidthAnswer = Q6_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' This is the only answer in the file read as a number rather than a backend name.
            ' When the question is missing, the -1 default is not overwritten.
            If (Not Q7_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then
                QV7_Frame_CustomJambOverallWidthFloatValue = Q7_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub
        ''' <summary>
        ''' Series, unit-type and frame fields are filled in this order. Each init method guards
        ''' against a Nothing window by itself, so a Nothing window makes all three return without
        ''' writing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the product type and the moulding and slab style answers for both the door panel
    ''' and the sidelite panel. The door and sidelite lookups sit in separate init methods with
    ''' separate groups.
    ''' </summary>
    Private Class WindowInfo_WNPE555
        Public oWindow As AWindow
        ''' <summary>
        ''' Initialising with Nothing gives the ProductTypes default value. That value is what
        ''' remains when the window is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_PrestigeMouldingStyle As Question
        Public QV2_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Q3_DoorPanel_SteelSlabStyle As Question
        Public QV3_DoorPanel_SteelSlabStyleAnswer As String
        Public Group4_SidelitePanel As QuestionGroup
        Public Q5_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String
        Public Q6_SidelitePanel_SteelSideliteStyle As Question
        Public QV6_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            ' ProductType is copied once at construction. Later changes to the window do not
            ' update iPType.
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Not Group1_DoorPanel Is Nothing) Then
                Q2_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions("Prestige Moulding Style")
                Q3_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' Both door-panel questions fall back to the parent independently. One may come
                ' from the window and the other from its parent.
                If (Q2_DoorPanel_PrestigeMouldingStyle Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", oGroup, Q2_DoorPanel_PrestigeMouldingStyle)
                If (Q3_DoorPanel_SteelSlabStyle Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oGroup, Q3_DoorPanel_SteelSlabStyle)
            End If

            If (Not Q2_DoorPanel_PrestigeMouldingStyle Is Nothing) Then
                QV2_DoorPanel_PrestigeMouldingStyleAnswer = Q2_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If
            If (Not Q3_DoorPanel_SteelSlabStyle Is Nothing) Then
                QV3_DoorPanel_SteelSlabStyleAnswer = Q3_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            ' The sidelite group is looked up separately from "Door Panel". A window with a door
            ' panel group but no sidelite group still gets its sidelite questions from the parent,
            ' when one exists.
            Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Not Group4_SidelitePanel Is Nothing) Then
                Q5_SidelitePanel_SidelitePrestigeMouldingStyle = Group4_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
                Q6_SidelitePanel_SteelSideliteStyle = Group4_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q5_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", oGroup, Q5_SidelitePanel_SidelitePrestigeMouldingStyle)
                If (Q6_SidelitePanel_SteelSideliteStyle Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oGroup, Q6_SidelitePanel_SteelSideliteStyle)
            End If

            If (Not Q5_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing) Then
                QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q5_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            End If
            If (Not Q6_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                QV6_SidelitePanel_SteelSideliteStyleAnswer = Q6_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The product type is captured first, then the door panel, then the sidelite panel. The
        ''' three methods write separate fields.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Reads the door and sidelite style answers plus the "Slab Material" answer from "Unit Type".
    ''' It does not capture series or product type.
    ''' </summary>
    Private Class WindowInfo_WNPE556
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        ''' <summary>
        ''' The Q6 field belongs to the "Door Panel" group even though its number follows the
        ''' sidelite fields. It is filled in InitQuestions1 alongside Q2.
        ''' </summary>
        Public Q6_DoorPanel_PrestigeMouldingStyle As Question
        Public QV6_DoorPanel_PrestigeMouldingStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q5_SidelitePanel_SidelitePrestigeMouldingStyle As Question
        Public QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer As String
        Public Group7_UnitType As QuestionGroup
        Public Q8_UnitType_SlabMaterial As Question
        Public QV8_UnitType_SlabMaterialAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If (Not Group1_DoorPanel Is Nothing) Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
                Q6_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions("Prestige Moulding Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_DoorPanel_SteelSlabStyle Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oGroup, Q2_DoorPanel_SteelSlabStyle)
                If (Q6_DoorPanel_PrestigeMouldingStyle Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", oGroup, Q6_DoorPanel_PrestigeMouldingStyle)
            End If

            If (Not Q2_DoorPanel_SteelSlabStyle Is Nothing) Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            If (Not Q6_DoorPanel_PrestigeMouldingStyle Is Nothing) Then
                QV6_DoorPanel_PrestigeMouldingStyleAnswer = Q6_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Looks the sidelite questions up in the reverse order of the 555 class. Each assignment
        ''' targets its own field, so the order does not change what is captured.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then Exit Sub
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If (Not Group3_SidelitePanel Is Nothing) Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
                Q5_SidelitePanel_SidelitePrestigeMouldingStyle = Group3_SidelitePanel.Questions("Sidelite Prestige Moulding Style")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oGroup, Q4_SidelitePanel_SteelSideliteStyle)
                If (Q5_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Prestige Moulding Style", oGroup, Q5_SidelitePanel_SidelitePrestigeMouldingStyle)
            End If

            If (Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
            If (Not Q5_SidelitePanel_SidelitePrestigeMouldingStyle Is Nothing) Then
                QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = Q5_SidelitePanel_SidelitePrestigeMouldingStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The "Slab Material" lookup runs last and only touches Group7 and Q8 fields, so its
        ''' result does not depend on the door or sidelite lookups.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then Exit Sub
            Group7_UnitType = oWindow.QuestionGroups("Unit Type")
            If (Not Group7_UnitType Is Nothing) Then
                Q8_UnitType_SlabMaterial = Group7_UnitType.Questions("Slab Material")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q8_UnitType_SlabMaterial Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oGroup, Q8_UnitType_SlabMaterial)
            End If

            If (Not Q8_UnitType_SlabMaterial Is Nothing) Then
                QV8_UnitType_SlabMaterialAnswer = Q8_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Three independent lookups run in sequence. A Nothing window leaves all six answer
        ''' strings Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Pairs the "Screen Option" lookup with a not-set flag and a Boolean flag. The constructor
    ''' fills only the screen fields.
    ''' </summary>
    Private Class WindowInfo_WNPE558
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True, and CF_ICAP526 starts False. Nothing in this class changes either value.
        ''' </summary>
        Public CFNotSet_ICAP526 As Boolean = True
        Public CF_ICAP526 As Boolean
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Not Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Screen_ScreenOption Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
            End If

            ' The answer is Nothing if "Screen Option" is missing from both the window's "Screen"
            ' group and the parent.
            If (Not Q2_Screen_ScreenOption Is Nothing) Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the same screen fields as the 557, 558 and 562 classes. Each instance resolves them
    ''' again from its own window.
    ''' </summary>
    Private Class WindowInfo_WNPE559
        Public oWindow As AWindow
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Not Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Screen_ScreenOption Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
            End If

            If (Not Q2_Screen_ScreenOption Is Nothing) Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The constructor performs all lookups immediately. Building the object reads the window
        ''' at that moment, so an instance built before an answer change keeps the old answer.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' A further screen-option snapshot that follows the same local-then-parent rule and answer
    ''' read as the other screen classes.
    ''' </summary>
    Private Class WindowInfo_WNPE557
        Public oWindow As AWindow
        Public Group1_Screen As QuestionGroup
        Public Q2_Screen_ScreenOption As Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If (Not Group1_Screen Is Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions("Screen Option")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Screen_ScreenOption Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oGroup, Q2_Screen_ScreenOption)
            End If

            If (Not Q2_Screen_ScreenOption Is Nothing) Then
                QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the "Sash Lock" answer from the "Hardware" group. When the window has no parent,
    ''' only the window's own group is consulted.
    ''' </summary>
    Private Class WindowInfo_WNPE545
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_SashLock As Question
        Public QV2_Hardware_SashLockAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_SashLock = Group1_Hardware.Questions("Sash Lock")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Hardware_SashLock Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", oGroup, Q2_Hardware_SashLock)
            End If

            ' The answer is read from whichever question was resolved, local or parent. With
            ' neither, QV2_Hardware_SashLockAnswer stays Nothing.
            If (Not Q2_Hardware_SashLock Is Nothing) Then
                QV2_Hardware_SashLockAnswer = Q2_Hardware_SashLock.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same "Hardware"/"Sash Lock" capture as the class above, in a separate type with its own
    ''' fields.
    ''' </summary>
    Private Class WindowInfo_WNPE546
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_SashLock As Question
        Public QV2_Hardware_SashLockAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_SashLock = Group1_Hardware.Questions("Sash Lock")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Hardware_SashLock Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", oGroup, Q2_Hardware_SashLock)
            End If

            If (Not Q2_Hardware_SashLock Is Nothing) Then
                QV2_Hardware_SashLockAnswer = Q2_Hardware_SashLock.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' A third "Sash Lock" snapshot. Its fields are filled only by its own constructor call.
    ''' </summary>
    Private Class WindowInfo_WNPE547
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_SashLock As Question
        Public QV2_Hardware_SashLockAnswer As String

        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If (Not Group1_Hardware Is Nothing) Then
                Q2_Hardware_SashLock = Group1_Hardware.Questions("Sash Lock")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                If (Q2_Hardware_SashLock Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", oGroup, Q2_Hardware_SashLock)
            End If

            If (Not Q2_Hardware_SashLock Is Nothing) Then
                QV2_Hardware_SashLockAnswer = Q2_Hardware_SashLock.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID and the "Jamb Width" answer from the "Frame" group, a subset of what
    ''' the 554 class gathers.
    ''' </summary>
    Private Class WindowInfo_WNPE548
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String

        <JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If (Not Group1_Frame Is Nothing) Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                Dim oGroup As QuestionGroup = Nothing
                ' When the window's "Frame" group is absent, Group1_Frame stays Nothing, yet the
                ' question can still arrive from the parent through this call.
                If (Q2_Frame_JambWidth Is Nothing) Then _
oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oGroup, Q2_Frame_JambWidth)
            End If

            If (Not Q2_Frame_JambWidth Is Nothing) Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Copies the series ID first, then resolves "Jamb Width". With a Nothing window, iSeriesID
        ''' is 0 and the answer is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

End Class
