' Nested helper classes that each take a window object and, in their constructors, copy parts of
' it into public fields: the series ID, product types, chosen question references, those
' questions' current answer names and one dimension value. Each constructor stores the window
' first and then runs its initialisers in a fixed order. Every initialiser exits at once when the
' window is Nothing, which leaves the field defaults in place. Questions are looked up by group
' text and question text on the window itself, and only those not found there are searched for on
' the parent window. Answers are read once, after both lookups, so the fields are a snapshot taken
' at construction.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.Interface
Imports ZALDETIA.Paradigm

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials

    '========================================== Start Script Insert ==========================================
#Region "Auto-Generated Classes"

    ''' <summary>
    ''' Snapshot of one window: its series and product type, three Base Color questions, the
    ''' operating panel question from the Unit Type group, and four flag pairs that start out unset.
    ''' </summary>
    Private Class WindowInfo_WNPC288
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The explicit 0 is what stays here when the window is Nothing, because InitOtherFields
        ''' exits before it reads ProductType.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0

        ''' <summary>
        ''' Each CFNotSet_ field starts True beside a CF_ field that starts False. Nothing in this
        ''' class writes either one, so while the NotSet flag is still True the matching CF_ value
        ''' is only its default.
        ''' </summary>
        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CF_AcI1038CRen As Boolean
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        ''' <summary>
        ''' A group or question reference stays Nothing when neither the window nor its parent
        ''' supplies it. The matching QV answer string then also stays Nothing, not an empty string.
        ''' </summary>
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q5_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV5_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Q6_BaseColor_InteriorAluminumBaseColor As Question
        Public QV6_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Needs oWindow, so the constructor has to assign it before calling this. With a
            ' Nothing window, iSeriesID stays 0.
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The group is looked up on this window only. If that gives Nothing, all three
            ' questions skip the direct lookup and depend entirely on the parent search below.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q5_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
                Q6_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If

            ' The fallback is decided per question. A window whose own group has Base Color but
            ' not Exterior Aluminum Base Color takes the first from itself and the second from its
            ' parent.
            If Not oWindow.ParentWindow Is Nothing Then
                ' tmp only fills the call's group argument and is never read afterwards.
                ' Group1_BaseColor keeps whatever the window's own lookup gave, even when a
                ' question came from the parent.
                Dim tmp As QuestionGroup

                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tmp, Q2_BaseColor_BaseColor)
                If Q5_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tmp, Q5_BaseColor_ExteriorAluminumBaseColor)
                If Q6_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tmp, Q6_BaseColor_InteriorAluminumBaseColor)
            End If
            ' Answers are read only after the fallback, so each one comes from whichever window
            ' supplied its question. A later change to an answer is not seen unless a new instance
            ' is built.
            If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Not Q5_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV5_BaseColor_ExteriorAluminumBaseColorAnswer = Q5_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Not Q6_BaseColor_InteriorAluminumBaseColor Is Nothing Then QV6_BaseColor_InteriorAluminumBaseColorAnswer = Q6_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' Same two-stage lookup as InitQuestions1, for the single operating panel question in
            ' the Unit Type group.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", tmp, Q4_UnitType_OperatingPanelExteriorView)
            End If
            ' With no window-level or parent match, QV4 stays Nothing, so code that compares it
            ' must handle Nothing as well as real answer names.
            If Not Q4_UnitType_OperatingPanelExteriorView Is Nothing Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' oWindow must be set before the initialisers run, because each of them reads it. The
            ' initialisers write separate fields and do not read one another's results, so their
            ' relative order does not change the outcome.
            MyBase.New()
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Smaller snapshot holding only the series ID and the Base Color question with its answer
    ''' name.
    ''' </summary>
    Private Class WindowInfo_WNPC290
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The group and question texts are both "Base Color" here. The group lookup uses the
            ' first, and the question lookup and parent search use the second.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                ' In FindQuestion the first text is the group and the second is the question, the
                ' same order as the direct lookup above.
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tmp, Q2_BaseColor_BaseColor)
            End If
            If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Frame-only snapshot: three answer names plus one numeric question whose value is kept as a
    ''' Single rather than as an answer name.
    ''' </summary>
    Private Class WindowInfo_WNPC282
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BaseJambDepth As Question
        Public QV2_Frame_BaseJambDepthAnswer As String
        Public Q3_Frame_JambWidth As Question
        Public QV3_Frame_JambWidthAnswer As String
        Public Q4_Frame_OtherJambExtensionWidth As Question
        Public QV4_Frame_OtherJambExtensionWidthAnswer As String
        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Stays -1 when the window is Nothing or when neither the window nor its parent has the
        ''' question. A stored -1 therefore cannot be told apart from a real answer of -1.
        ''' </summary>
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The Frame group holds all four questions. If it is missing on the window, every one
            ' of them is left to the parent search.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_BaseJambDepth = Group1_Frame.Questions("Base Jamb Depth")
                Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q5_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                ' As in the other classes, only references still Nothing go to the parent, so a
                ' question present on the window always takes precedence.
                If Q2_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", tmp, Q2_Frame_BaseJambDepth)
                If Q3_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tmp, Q3_Frame_JambWidth)
                If Q4_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", tmp, Q4_Frame_OtherJambExtensionWidth)
                If Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", tmp, Q5_Frame_CustomJambOverallWidthFreeNumeric)
            End If
            If Not Q2_Frame_BaseJambDepth Is Nothing Then QV2_Frame_BaseJambDepthAnswer = Q2_Frame_BaseJambDepth.CurrentAnswerBackendName
            If Not Q3_Frame_JambWidth Is Nothing Then QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            If Not Q4_Frame_OtherJambExtensionWidth Is Nothing Then QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            ' Reads CurrentFloatValue instead of CurrentAnswerBackendName. If the window's Frame
            ' group lacks this question and the parent supplies it, the parent's current value
            ' replaces the -1 default.
            If Not Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            ' Only two initialisers run here: the series ID first, then the Frame questions.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Minimal snapshot that records only the series ID, or 0 when the window is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNPC298
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Widest snapshot: product type and base product type, six flag pairs, questions from the Base
    ''' Color, Unit Type, Hardware, Frame, Screen and Glass groups, and the Call Height dimension.
    ''' </summary>
    Private Class WindowInfo_WNPC285
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = 0
        ''' <summary>
        ''' Filled from BaseProductType next to ProductType. Both keep the 0 default when the window
        ''' is Nothing.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = 0

        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CF_AcI1038CRen As Boolean
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean
        ''' <summary>
        ''' Same unset-flag convention as WindowInfo_WNPC288, with slider-right and slider-left
        ''' pairs added to the row pairs.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainSliderRight As Boolean = True
        Public CF_DoesAssemblyNameContainSliderRight As Boolean
        Public CFNotSet_DoesAssemblyNameContainSliderLeft As Boolean = True
        Public CF_DoesAssemblyNameContainSliderLeft As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        ''' <summary>
        ''' Question numbers in these names do not follow group order. Q14 and Q15 belong to Base
        ''' Color but are declared after Q13 of Screen, so match fields by question text.
        ''' </summary>
        Public Q14_BaseColor_InteriorAluminumBaseColor As Question
        Public QV14_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Q15_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV15_BaseColor_ExteriorAluminumBaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group5_Hardware As QuestionGroup
        Public Q6_Hardware_LockType As Question
        Public QV6_Hardware_LockTypeAnswer As String
        Public Q7_Hardware_Footlock As Question
        Public QV7_Hardware_FootlockAnswer As String
        Public Q19_Hardware_ReinforcedMeetingSash As Question
        Public QV19_Hardware_ReinforcedMeetingSashAnswer As String
        Public Group8_Frame As QuestionGroup
        Public Q9_Frame_CompleteDoor As Question
        Public QV9_Frame_CompleteDoorAnswer As String
        Public Group10_Screen As QuestionGroup
        Public Q11_Screen_ScreenSide As Question
        Public QV11_Screen_ScreenSideAnswer As String
        Public Q12_Screen_LumaPanelSetup As Question
        Public QV12_Screen_LumaPanelSetupAnswer As String
        Public Q13_Screen_2Plus2PanelSetup As Question
        Public QV13_Screen_2Plus2PanelSetupAnswer As String
        Public Q16_Screen_LumaScreenConfiguration As Question
        Public QV16_Screen_LumaScreenConfigurationAnswer As String
        Public Group17_Glass As QuestionGroup
        Public Q18_Glass_GlazingMethod As Question
        Public QV18_Glass_GlazingMethodAnswer As String
        ''' <summary>
        ''' Filled by InitDimensions. DV20 stays -1 when the dimension is not found or the window is
        ''' Nothing.
        ''' </summary>
        Public D20_CallHeightFree As Dimension
        Public DV20_CallHeightValue As Single = -1

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Reads three window properties in one place, so the later initialisers do not depend
            ' on them.
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Each InitQuestions method handles one group. A group missing on the window affects only
        ''' the questions of its own method.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q14_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
                Q15_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            ' The parent search here covers the three Base Color questions separately, each only
            ' if its direct lookup failed.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tmp, Q2_BaseColor_BaseColor)
                If Q14_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tmp, Q14_BaseColor_InteriorAluminumBaseColor)
                If Q15_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tmp, Q15_BaseColor_ExteriorAluminumBaseColor)
            End If
            If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Not Q14_BaseColor_InteriorAluminumBaseColor Is Nothing Then QV14_BaseColor_InteriorAluminumBaseColorAnswer = Q14_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            If Not Q15_BaseColor_ExteriorAluminumBaseColor Is Nothing Then QV15_BaseColor_ExteriorAluminumBaseColorAnswer = Q15_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' Same guard as every initialiser: with no window, all Unit Type fields keep their
            ' defaults.
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", tmp, Q4_UnitType_OperatingPanelExteriorView)
            End If
            If Not Q4_UnitType_OperatingPanelExteriorView Is Nothing Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            ' Three Hardware questions share one group lookup. The parent fallback below fills any
            ' that the window's group lacked.
            Group5_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group5_Hardware Is Nothing Then
                Q6_Hardware_LockType = Group5_Hardware.Questions("Lock Type")
                Q7_Hardware_Footlock = Group5_Hardware.Questions("Footlock")
                Q19_Hardware_ReinforcedMeetingSash = Group5_Hardware.Questions("Reinforced Meeting Sash")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                If Q6_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", tmp, Q6_Hardware_LockType)
                If Q7_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", tmp, Q7_Hardware_Footlock)
                If Q19_Hardware_ReinforcedMeetingSash Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", tmp, Q19_Hardware_ReinforcedMeetingSash)
            End If
            ' Lock type, footlock and reinforced meeting sash answers are cached as answer names.
            ' A Nothing answer means the question was found on neither window.
            If Not Q6_Hardware_LockType Is Nothing Then QV6_Hardware_LockTypeAnswer = Q6_Hardware_LockType.CurrentAnswerBackendName
            If Not Q7_Hardware_Footlock Is Nothing Then QV7_Hardware_FootlockAnswer = Q7_Hardware_Footlock.CurrentAnswerBackendName
            If Not Q19_Hardware_ReinforcedMeetingSash Is Nothing Then QV19_Hardware_ReinforcedMeetingSashAnswer = Q19_Hardware_ReinforcedMeetingSash.CurrentAnswerBackendName
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub

            ' Complete Door comes from this class's own Frame group field, separate from the Frame
            ' fields of the other classes.
            Group8_Frame = oWindow.QuestionGroups("Frame")
            If Not Group8_Frame Is Nothing Then
                Q9_Frame_CompleteDoor = Group8_Frame.Questions("Complete Door")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                If Q9_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", tmp, Q9_Frame_CompleteDoor)
            End If
            ' Cached once, like every other answer here.
            If Not Q9_Frame_CompleteDoor Is Nothing Then QV9_Frame_CompleteDoorAnswer = Q9_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions5()
            If oWindow Is Nothing Then Exit Sub

            ' Four Screen questions, including the Luma and 2Plus2 panel setups, are read from one
            ' group.
            Group10_Screen = oWindow.QuestionGroups("Screen")
            If Not Group10_Screen Is Nothing Then
                Q11_Screen_ScreenSide = Group10_Screen.Questions("Screen Side")
                Q12_Screen_LumaPanelSetup = Group10_Screen.Questions("Luma Panel Setup")
                Q13_Screen_2Plus2PanelSetup = Group10_Screen.Questions("2Plus2 Panel Setup")
                Q16_Screen_LumaScreenConfiguration = Group10_Screen.Questions("Luma Screen Configuration")
            End If

            ' The fallback handles each Screen question individually. A window can mix its own
            ' Screen Side with a parent's Luma Screen Configuration.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                If Q11_Screen_ScreenSide Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", tmp, Q11_Screen_ScreenSide)
                If Q12_Screen_LumaPanelSetup Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", tmp, Q12_Screen_LumaPanelSetup)
                If Q13_Screen_2Plus2PanelSetup Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "2Plus2 Panel Setup", tmp, Q13_Screen_2Plus2PanelSetup)
                If Q16_Screen_LumaScreenConfiguration Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", tmp, Q16_Screen_LumaScreenConfiguration)
            End If
            If Not Q11_Screen_ScreenSide Is Nothing Then QV11_Screen_ScreenSideAnswer = Q11_Screen_ScreenSide.CurrentAnswerBackendName
            If Not Q12_Screen_LumaPanelSetup Is Nothing Then QV12_Screen_LumaPanelSetupAnswer = Q12_Screen_LumaPanelSetup.CurrentAnswerBackendName
            If Not Q13_Screen_2Plus2PanelSetup Is Nothing Then QV13_Screen_2Plus2PanelSetupAnswer = Q13_Screen_2Plus2PanelSetup.CurrentAnswerBackendName
            If Not Q16_Screen_LumaScreenConfiguration Is Nothing Then QV16_Screen_LumaScreenConfigurationAnswer = Q16_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions6()
            If oWindow Is Nothing Then Exit Sub

            ' The Glass group supplies only the glazing method in this class.
            Group17_Glass = oWindow.QuestionGroups("Glass")
            If Not Group17_Glass Is Nothing Then
                Q18_Glass_GlazingMethod = Group17_Glass.Questions("Glazing Method")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                If Q18_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tmp, Q18_Glass_GlazingMethod)
            End If
            ' A missing glazing method leaves QV18 Nothing.
            If Not Q18_Glass_GlazingMethod Is Nothing Then QV18_Glass_GlazingMethodAnswer = Q18_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Exit Sub

            ' Unlike the questions, the dimension has no parent-window fallback. If Call Height
            ' exists only on the parent, DV20 stays -1.
            oWindow.FindDimension("Call Height", D20_CallHeightFree)
            ' Value is copied once. Later edits to the dimension are not reflected in DV20.
            If Not D20_CallHeightFree Is Nothing Then DV20_CallHeightValue = D20_CallHeightFree.Value
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Sets the window, then fills other fields, the six question groups and finally the
            ' dimension. Each step reads only oWindow.
            MyBase.New()
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
            InitDimensions()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPC295
        ''' <summary>
        ''' Fields for the series ID, two Base Color questions and four Frame questions. Q6 keeps
        ''' only the question reference and has no cached value field.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q8_BaseColor_InteriorAluminumBaseColor As Question
        Public QV8_BaseColor_InteriorAluminumBaseColorAnswer As String
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_JambWidth As Question
        Public QV4_Frame_JambWidthAnswer As String
        Public Q5_Frame_OtherJambExtensionWidth As Question
        Public QV5_Frame_OtherJambExtensionWidthAnswer As String
        Public Q6_Frame_CustomJambOverallWidthFreeNumeric As Question
        Public Q7_Frame_BaseJambDepth As Question
        Public QV7_Frame_BaseJambDepthAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Interior Aluminum Base Color is Q8 here, Q6 in WindowInfo_WNPC288 and Q14 in
            ' WindowInfo_WNPC285. The numbers are local to each class, so match fields by question
            ' text.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q8_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmp As QuestionGroup

                ' Only questions still missing after the window's own group lookup are passed to
                ' the parent search.
                If Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tmp, Q2_BaseColor_BaseColor)
                If Q8_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tmp, Q8_BaseColor_InteriorAluminumBaseColor)
            End If
            ' Answer names are read after the fallback and stay Nothing for questions found on
            ' neither window.
            If Not Q2_BaseColor_BaseColor Is Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Not Q8_BaseColor_InteriorAluminumBaseColor Is Nothing Then QV8_BaseColor_InteriorAluminumBaseColorAnswer = Q8_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

    End Class

#End Region
    '=========================================== End Script Insert ===========================================

End Class 'GeneratedScript_BillOfMaterials
