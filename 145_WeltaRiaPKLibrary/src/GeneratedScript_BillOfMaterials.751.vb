' Classes that capture a window's configuration once, when they are built, so later code can read
' plain fields instead of querying the window again. Each nested class takes an AWindow, and its
' constructor runs its Init methods in a fixed order. Each Init method looks up named question
' groups and questions on the window. For any question still Nothing, it falls back to
' ParentWindow.FindQuestion, and then it copies the current answer into a String or Single field.
' Fields whose question or dimension is never found keep their defaults: Nothing for answers and
' -1 for numeric values. A Nothing window yields an object holding only those defaults.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    Private Partial Class WindowInfo_WNPC295

        ''' <summary>
        ''' Starts at -1 and stays -1 when the Custom Jamb Overall Width question is found neither
        ''' on the window nor on its parent, so readers can tell that case apart from a value that
        ''' was actually read.
        ''' </summary>
        Public QV6_Frame_CustomJambOverallWidthFloatValue As Single = -1

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            ' An early return leaves every Frame question and answer field at its default, so a
            ' window-less instance has Nothing answers and -1 for the custom width.
            If oWindow Is Nothing Then Return

            ' The window's own Frame group is tried first; the Nothing check below covers windows
            ' that have no such group, in which case only the parent fallback can fill the
            ' questions.
            Group3_Frame = oWindow.QuestionGroups.Item("Frame")
            ' All four questions are read from the same group object, so one group lookup serves
            ' the whole block.
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_JambWidth = Group3_Frame.Questions.Item("Jamb Width")
                Q5_Frame_OtherJambExtensionWidth = Group3_Frame.Questions.Item("Other Jamb Extension Width")
                Q6_Frame_CustomJambOverallWidthFreeNumeric = Group3_Frame.Questions.Item("Custom Jamb Overall Width")
                Q7_Frame_BaseJambDepth = Group3_Frame.Questions.Item("Base Jamb Depth")
            End If

            ' The parent is consulted only for questions still Nothing after the window's own
            ' lookup, so a question on the window always takes precedence over the parent's
            ' question of the same name.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One scratch variable is passed as the group argument to all four FindQuestion
                ' calls; its value is never read afterwards in this method.
                Dim Dummy_Q2_Frame_ProductFrame As QuestionGroup = Nothing
                ' Each fallback is guarded separately, so a window that has some Frame questions
                ' but lacks others gets only the missing ones from the parent.
                If Q4_Frame_JambWidth Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Dummy_Q2_Frame_ProductFrame, Q4_Frame_JambWidth)
                If Q5_Frame_OtherJambExtensionWidth Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", Dummy_Q2_Frame_ProductFrame, Q5_Frame_OtherJambExtensionWidth)
                If Q6_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", Dummy_Q2_Frame_ProductFrame, Q6_Frame_CustomJambOverallWidthFreeNumeric)
                If Q7_Frame_BaseJambDepth Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", Dummy_Q2_Frame_ProductFrame, Q7_Frame_BaseJambDepth)
            End If

            ' Answers are read only after both lookups, so each reflects whichever source supplied
            ' the question; an unresolved question leaves its answer field at Nothing.
            If Q4_Frame_JambWidth IsNot Nothing Then QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
            If Q5_Frame_OtherJambExtensionWidth IsNot Nothing Then QV5_Frame_OtherJambExtensionWidthAnswer = _
                Q5_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            ' Unlike the other three questions, this one is read as a number through
            ' CurrentFloatValue rather than as a backend answer name, and it overwrites the -1
            ' default only when the question exists.
            If Q6_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then QV6_Frame_CustomJambOverallWidthFloatValue = _
                Q6_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            If Q7_Frame_BaseJambDepth IsNot Nothing Then QV7_Frame_BaseJambDepthAnswer = _
                Q7_Frame_BaseJambDepth.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored first, because every Init method reads Me.oWindow and
            ' returns early when it is Nothing.
            Me.oWindow = oWindow
            ' InitOtherFields runs before the question loaders, and InitQuestions1 before
            ' InitQuestions2, keeping the same fixed order as the other classes in this file.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class
    ''' <summary>
    ''' Captures only the window's series ID; it has no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNPC296

        Public oWindow As AWindow

        ''' <summary>
        ''' Keeps the Integer default of 0 when no window is supplied.
        ''' </summary>
        Public iSeriesID As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' With no window, iSeriesID keeps its default.
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window is assigned before InitOtherFields, which reads it.
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class
    ''' <summary>
    ''' Captures only the Frame group's Jamb Width question and its current backend answer name.
    ''' </summary>
    Private Class WindowInfo_WNPC306

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Returns before touching any group, so a window-less instance keeps Nothing in all
            ' fields.
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
            End If

            ' The parent fallback runs only if the window itself had no Jamb Width question,
            ' whether because the Frame group was missing or because the question was absent from
            ' it.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q2_Frame_ProductFrame As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Dummy_Q2_Frame_ProductFrame, Q2_Frame_JambWidth)
            End If

            ' Left as Nothing when neither the window nor its parent supplies the question.
            If Q2_Frame_JambWidth IsNot Nothing Then QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be set before InitQuestions1, which relies on it.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Same structure and lookup order as WindowInfo_WNPC306: Jamb Width from the Frame group, with
    ''' a parent fallback.
    ''' </summary>
    Private Class WindowInfo_WNPC307

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' A Nothing window leaves the group, question and answer fields at Nothing.
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
            End If

            ' Fills the question from the parent only when the window's own Frame group did not
            ' provide it.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q2_Frame_ProductFrame As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", Dummy_Q2_Frame_ProductFrame, Q2_Frame_JambWidth)
            End If

            ' The answer is taken after the fallback, so it comes from whichever window held the
            ' question.
            If Q2_Frame_JambWidth IsNot Nothing Then QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' The widest snapshot in this file. It holds series and product-type values, six question
    ''' groups with their questions and answers, one dimension value, and several flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNPC286

        Public oWindow As AWindow

        Public iSeriesID As Integer
        ''' <summary>
        ''' CType(Nothing, ProductTypes) yields the enum's default value, which both product-type
        ''' fields keep when no window is supplied.
        ''' </summary>
        Public iPType As ProductTypes = CType(Nothing, ProductTypes)
        Public iBasePType As ProductTypes = CType(Nothing, ProductTypes)

        ''' <summary>
        ''' Each CFNotSet_ field starts True and its CF_ partner starts False; the constructor and
        ''' Init methods in this class assign neither of them.
        ''' </summary>
        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CF_AcI1038CRen As Boolean
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean

        ''' <summary>
        ''' Same True/False starting pair as above, one pair per named condition.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainSliderLeft As Boolean = True
        Public CF_DoesAssemblyNameContainSliderLeft As Boolean

        Public CFNotSet_DoesAssemblyNameContainSliderRight As Boolean = True
        Public CF_DoesAssemblyNameContainSliderRight As Boolean

        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean

        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        Public Group1_BaseColor As QuestionGroup

        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        Public Q14_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV14_BaseColor_ExteriorAluminumBaseColorAnswer As String

        Public Q15_BaseColor_InteriorAluminumBaseColor As Question
        Public QV15_BaseColor_InteriorAluminumBaseColorAnswer As String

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
        ''' Holds the Call Height dimension object if FindDimension supplies one;
        ''' DV20_CallHeightValue below mirrors its Value.
        ''' </summary>
        Public D20_CallHeightFree As Dimension
        ''' <summary>
        ''' Stays -1 when no Call Height dimension is found, matching the sentinel used for numeric
        ''' fields elsewhere in this file.
        ''' </summary>
        Public DV20_CallHeightValue As Single = -1

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' Copies three window properties; a Nothing window leaves iSeriesID at 0 and both
            ' product types at their enum default.
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Each InitQuestions method repeats this guard independently, so each is safe to run
            ' even when the window is Nothing.
            If oWindow Is Nothing Then Return

            ' Resolves three Base Color questions from one group lookup.
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
                Q14_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Exterior Aluminum Base Color")
                Q15_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If

            ' Each of the three questions falls back to the parent on its own, so a partially
            ' populated group is completed question by question.
            If oWindow.ParentWindow IsNot Nothing Then
                ' A shared scratch group argument for the three FindQuestion calls; it is not read
                ' afterwards.
                Dim Dummy_Q2_BaseColor_BaseColors As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Dummy_Q2_BaseColor_BaseColors, Q2_BaseColor_BaseColor)
                If Q14_BaseColor_ExteriorAluminumBaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", Dummy_Q2_BaseColor_BaseColors, Q14_BaseColor_ExteriorAluminumBaseColor)
                If Q15_BaseColor_InteriorAluminumBaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Dummy_Q2_BaseColor_BaseColors, Q15_BaseColor_InteriorAluminumBaseColor)
            End If

            ' Answers are copied only after the fallbacks, so they reflect the final resolved
            ' question objects.
            If Q2_BaseColor_BaseColor IsNot Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Q14_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then QV14_BaseColor_ExteriorAluminumBaseColorAnswer = Q14_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            If Q15_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then QV15_BaseColor_InteriorAluminumBaseColorAnswer = Q15_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the Unit Type group's operating panel question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            ' Parent lookup uses the same group and question names as the local lookup above.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q4_UnitType_UnitTypes As QuestionGroup = Nothing
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", Dummy_Q4_UnitType_UnitTypes, Q4_UnitType_OperatingPanelExteriorView)
            End If

            ' Left Nothing if neither window has the question.
            If Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves three Hardware questions: lock type, footlock and reinforced meeting sash.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            Group5_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Group5_Hardware IsNot Nothing Then
                Q6_Hardware_LockType = Group5_Hardware.Questions.Item("Lock Type")
                Q7_Hardware_Footlock = Group5_Hardware.Questions.Item("Footlock")
                Q19_Hardware_ReinforcedMeetingSash = Group5_Hardware.Questions.Item("Reinforced Meeting Sash")
            End If

            ' Only the questions the window lacked are requested from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q6_Hardware_SashLockTypes As QuestionGroup = Nothing
                If Q6_Hardware_LockType Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", Dummy_Q6_Hardware_SashLockTypes, Q6_Hardware_LockType)
                If Q7_Hardware_Footlock Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", Dummy_Q6_Hardware_SashLockTypes, Q7_Hardware_Footlock)
                If Q19_Hardware_ReinforcedMeetingSash Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", Dummy_Q6_Hardware_SashLockTypes, Q19_Hardware_ReinforcedMeetingSash)
            End If

            ' These three answers are filled independently, so any subset can be Nothing.
            If Q6_Hardware_LockType IsNot Nothing Then QV6_Hardware_LockTypeAnswer = Q6_Hardware_LockType.CurrentAnswerBackendName
            If Q7_Hardware_Footlock IsNot Nothing Then QV7_Hardware_FootlockAnswer = Q7_Hardware_Footlock.CurrentAnswerBackendName
            If Q19_Hardware_ReinforcedMeetingSash IsNot Nothing Then QV19_Hardware_ReinforcedMeetingSashAnswer = Q19_Hardware_ReinforcedMeetingSash.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Looks up the Frame group for its Complete Door question; the group is fetched again here
        ''' rather than shared with other loaders.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then Return

            Group8_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group8_Frame IsNot Nothing Then
                Q9_Frame_CompleteDoor = Group8_Frame.Questions.Item("Complete Door")
            End If

            ' The fallback is skipped when the window has no parent, leaving the question Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q9_Frame_FrameTypes As QuestionGroup = Nothing
                If Q9_Frame_CompleteDoor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", Dummy_Q9_Frame_FrameTypes, Q9_Frame_CompleteDoor)
            End If

            ' The answer stays Nothing when the question is unresolved.
            If Q9_Frame_CompleteDoor IsNot Nothing Then QV9_Frame_CompleteDoorAnswer = Q9_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves four Screen questions from a single group lookup.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions5()
            If oWindow Is Nothing Then Return

            Group10_Screen = oWindow.QuestionGroups.Item("Screen")
            If Group10_Screen IsNot Nothing Then
                Q11_Screen_ScreenSide = Group10_Screen.Questions.Item("Screen Side")
                Q12_Screen_LumaPanelSetup = Group10_Screen.Questions.Item("Luma Panel Setup")
                Q13_Screen_2Plus2PanelSetup = Group10_Screen.Questions.Item("2Plus2 Panel Setup")
                Q16_Screen_LumaScreenConfiguration = Group10_Screen.Questions.Item("Luma Screen Configuration")
            End If

            ' The parent is searched only for questions still Nothing, one guarded call per
            ' question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q11_Screen_ScreenConfigurations As QuestionGroup = Nothing
                If Q11_Screen_ScreenSide Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", Dummy_Q11_Screen_ScreenConfigurations, Q11_Screen_ScreenSide)
                If Q12_Screen_LumaPanelSetup Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", Dummy_Q11_Screen_ScreenConfigurations, Q12_Screen_LumaPanelSetup)
                If Q13_Screen_2Plus2PanelSetup Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Screen", "2Plus2 Panel Setup", Dummy_Q11_Screen_ScreenConfigurations, Q13_Screen_2Plus2PanelSetup)
                If Q16_Screen_LumaScreenConfiguration Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", Dummy_Q11_Screen_ScreenConfigurations, Q16_Screen_LumaScreenConfiguration)
            End If

            ' Each answer is copied under its own guard, so a missing question leaves only its own
            ' answer at Nothing.
            If Q11_Screen_ScreenSide IsNot Nothing Then QV11_Screen_ScreenSideAnswer = Q11_Screen_ScreenSide.CurrentAnswerBackendName
            If Q12_Screen_LumaPanelSetup IsNot Nothing Then QV12_Screen_LumaPanelSetupAnswer = Q12_Screen_LumaPanelSetup.CurrentAnswerBackendName
            If Q13_Screen_2Plus2PanelSetup IsNot Nothing Then QV13_Screen_2Plus2PanelSetupAnswer = Q13_Screen_2Plus2PanelSetup.CurrentAnswerBackendName
            If Q16_Screen_LumaScreenConfiguration IsNot Nothing Then QV16_Screen_LumaScreenConfigurationAnswer = Q16_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Resolves the Glass group's Glazing Method question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions6()
            If oWindow Is Nothing Then Return

            Group17_Glass = oWindow.QuestionGroups.Item("Glass")
            If Group17_Glass IsNot Nothing Then
                Q18_Glass_GlazingMethod = Group17_Glass.Questions.Item("Glazing Method")
            End If

            ' The parent fallback applies only when the window's Glass group did not yield the
            ' question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q18_Glass_MDStops As QuestionGroup = Nothing
                If Q18_Glass_GlazingMethod Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", Dummy_Q18_Glass_MDStops, Q18_Glass_GlazingMethod)
            End If

            ' Copied after the fallback so the answer matches the final question.
            If Q18_Glass_GlazingMethod IsNot Nothing Then QV18_Glass_GlazingMethodAnswer = Q18_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitDimensions()
            ' A Nothing window leaves D20_CallHeightFree at Nothing and DV20_CallHeightValue at
            ' -1.
            If oWindow Is Nothing Then Return

            ' Dimensions are looked up only on the window itself, with no parent fallback, unlike
            ' the question loaders above.
            oWindow.FindDimension("Call Height", D20_CallHeightFree)
            ' Overwrites the -1 sentinel only when a dimension object was obtained.
            If D20_CallHeightFree IsNot Nothing Then DV20_CallHeightValue = D20_CallHeightFree.Value
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Stored first because every Init method below reads Me.oWindow and exits when it is
            ' Nothing.
            Me.oWindow = oWindow
            ' Runs window properties, then the six question loaders, then dimensions; the loaders
            ' are independent of one another, and each sets only its own fields.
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
    ''' <summary>
    ''' Captures the series ID plus three single-question lookups: Garden door model, Unit Type
    ''' product branding and base color.
    ''' </summary>
    Private Class WindowInfo_WNPC312

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_Garden As QuestionGroup

        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String

        Public Group3_UnitType As QuestionGroup

        Public Q4_UnitType_ProductBranding As Question
        Public QV4_UnitType_ProductBrandingAnswer As String

        Public Group5_BaseColor As QuestionGroup

        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iSeriesID at 0.
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Tries the window's own Garden group first.
            Group1_Garden = oWindow.QuestionGroups.Item("Garden")
            If Group1_Garden IsNot Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions.Item("Door Model")
            End If

            ' Falls back to the parent only if Door Model was not found locally.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q2_Garden_GardenWindowmodels As QuestionGroup = Nothing
                If Q2_Garden_DoorModel Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", Dummy_Q2_Garden_GardenWindowmodels, Q2_Garden_DoorModel)
            End If

            ' The answer stays Nothing when the question is unresolved.
            If Q2_Garden_DoorModel IsNot Nothing Then QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' The Unit Type group is read for its Product Branding question only.
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_ProductBranding = Group3_UnitType.Questions.Item("Product Branding")
            End If

            ' The parent fallback uses the same group and question names as the local lookup.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q4_UnitType_UnitTypes As QuestionGroup = Nothing
                If Q4_UnitType_ProductBranding Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", Dummy_Q4_UnitType_UnitTypes, Q4_UnitType_ProductBranding)
            End If

            If Q4_UnitType_ProductBranding IsNot Nothing Then QV4_UnitType_ProductBrandingAnswer = Q4_UnitType_ProductBranding.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Return

            ' The Base Color group is read for its Base Color question only.
            Group5_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group5_BaseColor IsNot Nothing Then
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions.Item("Base Color")
            End If

            ' The parent fallback fills the question only when the window lacked it.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q6_BaseColor_BaseColors As QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Dummy_Q6_BaseColor_BaseColors, Q6_BaseColor_BaseColor)
            End If

            If Q6_BaseColor_BaseColor IsNot Nothing Then QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window is set before the four Init methods, which all read it.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub

    End Class
    ''' <summary>
    ''' Captures the series ID and two Base Color questions, the general base color and the interior
    ''' aluminum base color.
    ''' </summary>
    Private Class WindowInfo_WNPC294

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_BaseColor As QuestionGroup

        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        Public Q3_BaseColor_InteriorAluminumBaseColor As Question
        Public QV3_BaseColor_InteriorAluminumBaseColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' A Nothing window leaves iSeriesID at 0.
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Both questions come from the same group when it exists on the window.
            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
                Q3_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions.Item("Interior Aluminum Base Color")
            End If

            ' The parent fallback is applied per question, so one can come from the window and the
            ' other from the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q2_BaseColor_BaseColors As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Dummy_Q2_BaseColor_BaseColors, Q2_BaseColor_BaseColor)
                If Q3_BaseColor_InteriorAluminumBaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", Dummy_Q2_BaseColor_BaseColors, Q3_BaseColor_InteriorAluminumBaseColor)
            End If

            ' The two answers are filled independently, so either can remain Nothing.
            If Q2_BaseColor_BaseColor IsNot Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            If Q3_BaseColor_InteriorAluminumBaseColor IsNot Nothing Then QV3_BaseColor_InteriorAluminumBaseColorAnswer = Q3_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before InitOtherFields and InitQuestions1 run.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Captures the series ID and the Base Color group's Base Color answer.
    ''' </summary>
    Private Class WindowInfo_WNPC299

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_BaseColor As QuestionGroup

        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Returns early on a Nothing window, leaving the question and answer at Nothing.
            If oWindow Is Nothing Then Return

            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If

            ' The parent is searched only when the window's own group did not supply the question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q2_BaseColor_BaseColors As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Dummy_Q2_BaseColor_BaseColors, Q2_BaseColor_BaseColor)
            End If

            ' The answer reflects whichever window supplied the question.
            If Q2_BaseColor_BaseColor IsNot Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class
    ''' <summary>
    ''' Captures only the Base Color answer, without the series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC315

        Public oWindow As AWindow

        Public Group1_BaseColor As QuestionGroup

        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' A Nothing window leaves every field at Nothing.
            If oWindow Is Nothing Then Return

            Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions.Item("Base Color")
            End If

            ' The fallback fills the question from the parent when the local lookup failed.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim Dummy_Q2_BaseColor_BaseColors As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then _
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", Dummy_Q2_BaseColor_BaseColors, Q2_BaseColor_BaseColor)
            End If

            If Q2_BaseColor_BaseColor IsNot Nothing Then QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before InitQuestions1, which reads it.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class
    Private Partial Class WindowInfo_WNPC316

        ''' <summary>
        ''' Holds the same window reference and Base Color group, question and answer fields as
        ''' WindowInfo_WNPC315.
        ''' </summary>
        Public oWindow As AWindow

        Public Group1_BaseColor As QuestionGroup

        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
    End Class
End Class
