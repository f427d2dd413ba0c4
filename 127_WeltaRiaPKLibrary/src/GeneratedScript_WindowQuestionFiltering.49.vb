' Hides answers, whole questions or a whole question group on a window's configuration form, based
' on answers already given, the window's series and product types, and its frame dimensions, all
' read from winProps. The single method runs a fixed sequence of independent rules. Each rule
' tests its condition, checks that the target question or group object exists, and then turns off
' either one named answer or the whole item. When history viewing is enabled in the app config,
' each hide is also logged as a Deleted action carrying that rule's own number, its group,
' question and answer text, and the window. Nothing here sets visibility back to True, so hides
' only accumulate within a call and the order of the rules does not change which items end up
' hidden.
Option Strict Off
Option Explicit On

Imports WeltaRia.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.User
Imports System.Windows.Forms
Imports WeltaRia.PKClientInterface

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "     WindowQuestionFiltering S21"

    ''' <summary>
    ''' Every condition and target below comes from winProps. SourceWindow is passed only to the
    ''' custom condition further down, and that call also writes the only state this method leaves
    ''' behind on winProps.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S21(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        'begin generated code for WindowQuestionFiltering

        '    PROJECT : PK, PK Library
        '    MODULE  : PK, GeneratedScript_WindowQuestionFiltering


        'hide q 278 options 
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then

            ' For series 1 and 18 both left answers are hidden by two separate rules. Each rule
            ' has its own null check and its own history number, so editing or removing one leaves
            ' the other intact.
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then

                ' The answer is picked by its displayed text, so this string has to stay in step
                ' with the answer texts of question Q278.
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Left Operating Panel (Exterior View)")
                ' Logging is checked per rule. The arguments are the rule number, the group, the
                ' question, the answer, the Deleted action, an empty sixth value and the window.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56239, "Unit Type", "Operating Panel (Exterior View)", "Left Operating Panel (Exterior View)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then

                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Left Operating Panel (Exterior View 3LITE)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60938, "Unit Type", "Operating Panel (Exterior View)", "Left Operating Panel (Exterior View 3LITE)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        ' Only OrElse is used here, so any one test is enough: series 1, series 18, or one of the
        ' five door model texts compared exactly as written. For series 1 or 18 the left 3LITE
        ' answer was already hidden above, so it is hidden again and a second history entry is
        ' written.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 OrElse
                    winProps.QV258_Garden_DoorModelAnswer = "Eclispe" OrElse winProps.QV258_Garden_DoorModelAnswer = "Select" OrElse winProps.QV258_Garden_DoorModelAnswer = "Pro" OrElse winProps.QV258_Garden_DoorModelAnswer = "Extra" OrElse winProps.QV258_Garden_DoorModelAnswer = "Deluxe" Then

            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then

                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Left Operating Panel (Exterior View 3LITE)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75640, "Unit Type", "Operating Panel (Exterior View)", "Left Operating Panel (Exterior View 3LITE)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        ' Mirrors the left-panel rules above for the two right operating panel answers, using the
        ' same series test.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then

            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then

                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Right Operating Panel (Exterior View)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56240, "Unit Type", "Operating Panel (Exterior View)", "Right Operating Panel (Exterior View)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then

                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Right Operating Panel (Exterior View 3LITE)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60939, "Unit Type", "Operating Panel (Exterior View)", "Right Operating Panel (Exterior View 3LITE)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        ' Same combined series and door model test as the left 3LITE rule. For series 1 or 18 this
        ' also repeats the right 3LITE hide and logs it a second time.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 OrElse
                    winProps.QV258_Garden_DoorModelAnswer = "Eclispe" OrElse winProps.QV258_Garden_DoorModelAnswer = "Select" OrElse winProps.QV258_Garden_DoorModelAnswer = "Pro" OrElse winProps.QV258_Garden_DoorModelAnswer = "Extra" OrElse winProps.QV258_Garden_DoorModelAnswer = "Deluxe" Then

            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then

                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Right Operating Panel (Exterior View 3LITE)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75639, "Unit Type", "Operating Panel (Exterior View)", "Right Operating Panel (Exterior View 3LITE)", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        ' Screen Installation stays only when assembly is "Assembled" or the operating panel is
        ' one of the two center-panel answers. For example, with assembly "Assembled" the first
        ' Not is already False, so the question stays whatever the panel answer is.
        If Not (winProps.QV302_UnitType_AssemblyAnswer = "Assembled") AndAlso Not (winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso Not (winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") Then

            If winProps.Q303_Screen_ScreenInstallation IsNot Nothing Then

                ' Setting Visible hides the whole question rather than one answer, which is why
                ' the history entry passes an empty answer text.
                winProps.Q303_Screen_ScreenInstallation.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(14067, "Screen", "Screen Installation", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'GLazing Method
        If winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior and Interior" OrElse winProps.QV264_UnitType_SliderPanelSetsAnswer = "Interior Only" Then

            ' The three panel-set rules that follow form a matrix. "Exterior and Interior" removes
            ' all four "Set Only" answers. "Interior Only" removes both Exterior Set Only answers
            ' and the combined Exterior & Interior answers, leaving the Interior Set Only pair.
            ' "Exterior Only" does the reverse.
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then

                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Exterior Set Only, Single")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60547, "Glass", "Glazing Method", "Exterior Set Only, Single", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then

                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Exterior Set Only, Thermo")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60548, "Glass", "Glazing Method", "Exterior Set Only, Thermo", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'GLazing Method
        If winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior and Interior" OrElse winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior Only" Then

            ' Removes the Interior Set Only pair whenever exterior panels are part of the set,
            ' both for "Exterior and Interior" and for "Exterior Only".
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then

                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Interior Set Only, Single")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60549, "Glass", "Glazing Method", "Interior Set Only, Single", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then

                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Interior Set Only, Thermo")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60550, "Glass", "Glazing Method", "Interior Set Only, Thermo", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'GLazing Method
        If winProps.QV264_UnitType_SliderPanelSetsAnswer = "Interior Only" OrElse winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior Only" Then

            ' A single-side panel set cannot keep the combined single-glazed answer. The two rules
            ' further down do the same for the thermo combinations.
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then

                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Single Exterior & Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60551, "Glass", "Glazing Method", "Single Exterior & Interior", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Glazing Method
        If winProps.iSeriesID = 1 AndAlso Not (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then

            ' This rule does not depend on panel sets. Series 1 with QV3 not "Yes" drops "Single
            ' Exterior & Interior" as well, so with a single-side panel set this answer is hidden
            ' and logged twice.
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then

                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Single Exterior & Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72271, "Glass", "Glazing Method", "Single Exterior & Interior", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'GLazing Method
        If winProps.QV264_UnitType_SliderPanelSetsAnswer = "Interior Only" OrElse winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior Only" Then

            ' Completes the single-side case for the two thermo combinations. Each answer gets its
            ' own null check and history number.
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then

                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Thermo Exterior & Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60552, "Glass", "Glazing Method", "Thermo Exterior & Interior", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then

                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Thermo Exterior Single Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60553, "Glass", "Glazing Method", "Thermo Exterior Single Interior", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Screen
        If winProps.iBasePType = ProductTypes.Sliders Then

            ' For base product type Sliders the whole Screen group is hidden. The history entry
            ' has an empty question and answer because the target is the group.
            If winProps.Group244_Screen IsNot Nothing Then

                winProps.Group244_Screen.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72438, "Screen", "", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        ' All three alternatives require series 1. The first two need QV3 "No" plus an Interior
        ' Set Only glazing answer read from QV279. The third needs QV3 "Yes", Interior Set Only
        ' Thermo, and unit type not "Panel Only". Example: series 1, QV3 "Yes", unit type "Panel
        ' Only" and Thermo matches none of them, so this rule leaves the group alone.
        If (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single") OrElse (winProps.iSeriesID = 1 AndAlso Not (winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only") AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") Then

            If winProps.Group244_Screen IsNot Nothing Then

                winProps.Group244_Screen.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(58539, "Screen", "", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Screen Option
        If winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" OrElse winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" OrElse winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            ' Any single operating panel or center-panel answer removes "Two Screens". The "Left &
            ' Right Operating Panels" answer keeps it.
            If winProps.Q245_Screen_ScreenOption IsNot Nothing Then

                winProps.Q245_Screen_ScreenOption.Answers.SetVisible(False, "Two Screens")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(58593, "Screen", "Screen Option", "Two Screens", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Screen Sliding Screen Option
        If winProps.iPType = ProductTypes.SlidingScreenDoor AndAlso Not (winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse winProps.iPType = ProductTypes.ScreenSlider Then

            If winProps.Q245_Screen_ScreenOption IsNot Nothing Then

                winProps.Q245_Screen_ScreenOption.Answers.SetVisible(False, "Two Sliding Screens")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(58594, "Screen", "Screen Option", "Two Sliding Screens", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Hide Screen Option
        If winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" OrElse winProps.iSeriesID = 1 AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then

            If winProps.Q245_Screen_ScreenOption IsNot Nothing Then

                winProps.Q245_Screen_ScreenOption.Answers.SetVisible(False, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(70168, "Screen", "Screen Option", "None", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Screen Installation
        If winProps.QV304_Screen_ScreenOptionAnswer = "No Screen" OrElse winProps.QV304_Screen_ScreenOptionAnswer = "None" Then

            ' With no screen chosen the whole installation question goes. The rule near the top
            ' can hide the same question for other reasons, in which case both rules log.
            If winProps.Q303_Screen_ScreenInstallation IsNot Nothing Then

                winProps.Q303_Screen_ScreenInstallation.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67251, "Screen", "Screen Installation", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Q303 = Screen - Screen Installation
        If winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            ' The earlier assembly rule never hides this question for center-panel answers. So in
            ' that case the question usually stays visible, but without "Loose Screen", unless the
            ' screen option is "No Screen" or "None".
            If winProps.Q303_Screen_ScreenInstallation IsNot Nothing Then

                winProps.Q303_Screen_ScreenInstallation.Answers.SetVisible(False, "Loose Screen")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67288, "Screen", "Screen Installation", "Loose Screen", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Q303 = Screen - Screen Installation
        If winProps.QV5_UnitType_UnitTypeAnswer = "Screen Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then

            ' Screen-only units with QV3 "Yes" lose "Installed Screen", which leaves the remaining
            ' installation answers.
            If winProps.Q303_Screen_ScreenInstallation IsNot Nothing Then

                winProps.Q303_Screen_ScreenInstallation.Answers.SetVisible(False, "Installed Screen")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(70164, "Screen", "Screen Installation", "Installed Screen", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Hide Q305 - Screen Side 
        If winProps.iPType = ProductTypes.ScreenSlider AndAlso Not (winProps.iSeriesID = 1) AndAlso Not (winProps.iSeriesID = 18) Then

            ' Screen Side is hidden for the ScreenSlider product type outside series 1 and 18.
            If winProps.Q305_Screen_ScreenSide IsNot Nothing Then

                winProps.Q305_Screen_ScreenSide.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60587, "Screen", "Screen Side", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        ' Screen Side stays only for one-screen choices. The two-screen and no-screen answers
        ' listed here hide the whole question.
        If winProps.QV304_Screen_ScreenOptionAnswer = "Two Screens" OrElse winProps.QV304_Screen_ScreenOptionAnswer = "No Screen" OrElse winProps.QV304_Screen_ScreenOptionAnswer = "Two Sliding Screens" OrElse winProps.QV304_Screen_ScreenOptionAnswer = "None" Then

            If winProps.Q305_Screen_ScreenSide IsNot Nothing Then

                winProps.Q305_Screen_ScreenSide.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(55997, "Screen", "Screen Side", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'hide qusetions 
        If winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" Then

            ' Left-side operation, either center-left or the left 3LITE panel, removes "Right"
            ' from Screen Side. The next rule does the mirror image for right-side operation.
            If winProps.Q305_Screen_ScreenSide IsNot Nothing Then

                winProps.Q305_Screen_ScreenSide.Answers.SetVisible(False, "Right")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66566, "Screen", "Screen Side", "Right", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'hide qusetions 
        If winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" OrElse winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" Then

            If winProps.Q305_Screen_ScreenSide IsNot Nothing Then

                winProps.Q305_Screen_ScreenSide.Answers.SetVisible(False, "Left")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66567, "Screen", "Screen Side", "Left", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Hide Screen - Luma Screen Configuration
        If Not (winProps.iSeriesID = 18) OrElse Not (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then

            If winProps.Q306_Screen_LumaScreenConfiguration IsNot Nothing Then

                winProps.Q306_Screen_LumaScreenConfiguration.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84081, "Screen", "Luma Screen Configuration", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Hide Screen - Slider Screen Color 
        If winProps.QV304_Screen_ScreenOptionAnswer = "No Screen" OrElse winProps.QV304_Screen_ScreenOptionAnswer = "None" Then

            ' Slider Screen Color disappears with no screen, using the same two answers as the
            ' installation rule above.
            If winProps.Q307_Screen_SliderScreenColor IsNot Nothing Then

                winProps.Q307_Screen_SliderScreenColor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(80194, "Screen", "Slider Screen Color ", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Screen - Slider Screen Color 
        If (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso Not (winProps.QV308_Screen_LumaScreenConfigurationAnswer = "Interior Track")) OrElse winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then

            If winProps.Q307_Screen_SliderScreenColor IsNot Nothing Then

                winProps.Q307_Screen_SliderScreenColor.Answers.SetVisible(False, "Follow Interior Panel Color")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84090, "Screen", "Slider Screen Color ", "Follow Interior Panel Color", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'Screen - Slider Screen Color 
        If winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" OrElse winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV308_Screen_LumaScreenConfigurationAnswer = "Interior Track" Then

            If winProps.Q307_Screen_SliderScreenColor IsNot Nothing Then

                winProps.Q307_Screen_SliderScreenColor.Answers.SetVisible(False, "Follow Exterior Panel Color")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(80193, "Screen", "Slider Screen Color ", "Follow Exterior Panel Color", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'hide Screen - Screen Handle Model 
        Dim hideRenaissance As Boolean = Not (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
        ' The custom condition is consulted only when QV3 is not "Yes". With "Yes",
        ' hideRenaissance is already False and the condition is never evaluated.
        If hideRenaissance Then
            ' The result is computed once and cached on winProps. Clearing the NotSet flag makes
            ' later checks against the same winProps reuse the stored value instead of calling
            ' CustomCondition again.
            If winProps.CFNotSet_IsClientIDA9615 Then
                winProps.CF_IsClientIDA9615 = CustomCondition("IsClientIDA9615", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA9615 = False
            End If
            ' Renaissance is hidden only when QV3 is not "Yes" and the custom condition returns
            ' False. Example: QV3 "No" with the condition True keeps Renaissance visible.
            hideRenaissance = Not winProps.CF_IsClientIDA9615
        End If
        If hideRenaissance Then

            If winProps.Q309_Screen_ScreenHandleModel IsNot Nothing Then

                winProps.Q309_Screen_ScreenHandleModel.Answers.SetVisible(False, "Renaissance")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(74199, "Screen", "Screen Handle Model", "Renaissance", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        ' Only the four one-screen or two-screen answers keep the handle, shipping and mesh
        ' questions. Any other screen option hides all three. Each has its own null check, so a
        ' missing question does not stop the others from being hidden.
        If Not (winProps.QV304_Screen_ScreenOptionAnswer = "Two Screens") AndAlso Not (winProps.QV304_Screen_ScreenOptionAnswer = "Two Sliding Screens") AndAlso Not (winProps.QV304_Screen_ScreenOptionAnswer = "One Screen") AndAlso Not (winProps.QV304_Screen_ScreenOptionAnswer = "One Sliding Screen") Then

            If winProps.Q309_Screen_ScreenHandleModel IsNot Nothing Then
                winProps.Q309_Screen_ScreenHandleModel.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(74200, "Screen", "Screen Handle Model", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q260_Screen_ScreenShippedSeparately IsNot Nothing Then
                winProps.Q260_Screen_ScreenShippedSeparately.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85384, "Screen", "Screen Shipped Separately", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If

            If winProps.Q310_Screen_ScreenMesh IsNot Nothing Then
                winProps.Q310_Screen_ScreenMesh.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85381, "Screen", "Screen Mesh", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If
            End If
        End If


        'hide screen center mullion 
        If Not (winProps.iSeriesID = 18) OrElse Not (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse winProps.QV304_Screen_ScreenOptionAnswer = "No Screen" OrElse winProps.QV304_Screen_ScreenOptionAnswer = "None" Then

            ' Screen Center Mullion stays only when the series is 18, QV3 is "Yes" and a screen is
            ' actually chosen. Otherwise it is hidden.
            If winProps.Q311_Screen_ScreenCenterMullion IsNot Nothing Then

                winProps.Q311_Screen_ScreenCenterMullion.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85379, "Screen", "Screen Center Mullion", "", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'hide some options
        If Not (winProps.DV16_FrameHeightValue = 79.1875F) AndAlso Not (winProps.DV16_FrameHeightValue = 81.1875F) Then

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then

                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Round Top")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(13618, "Garden", "Door Model", "Round Top", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then

                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Cambered Top")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59893, "Garden", "Door Model", "Cambered Top", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'hide some options
        If Not (winProps.DV95_FrameWidthValue = 70.375F) AndAlso Not (winProps.DV95_FrameWidthValue = 104.1875F) Then

            ' Width gates Round Top as a separate rule. A window whose height matches but whose
            ' width is neither listed value still loses Round Top here.
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then

                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Round Top")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(13533, "Garden", "Door Model", "Round Top", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'hide some options
        If Not (winProps.DV95_FrameWidthValue = 70.375F) Then

            ' Cambered Top needs width 70.375 exactly. A width of 104.1875 keeps Round Top but
            ' removes Cambered Top.
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then

                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Cambered Top")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(59894, "Garden", "Door Model", "Cambered Top", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'hide some options
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then

            ' Taken with the three rules above, Round Top survives only when the height and the
            ' width each match one of their two values and QV3 is not "No". Cambered Top
            ' additionally needs width 70.375. Example: height 81.1875, width 70.375 and QV3 "Yes"
            ' keep both answers, while the same window with QV3 "No" loses both here.
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then

                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Cambered Top")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(74269, "Garden", "Door Model", "Cambered Top", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
            If winProps.Q258_Garden_DoorModel IsNot Nothing Then

                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Round Top")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(74270, "Garden", "Door Model", "Round Top", SharedLibrary.QAHistoryActions.Deleted, "", winProps.oWindow)
                End If

            End If
        End If


        'end generated code for WindowQuestionFiltering

    End Sub
#End Region

End Class
