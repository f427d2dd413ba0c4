' Hides or re-shows answers, and whole questions, on a window's configuration questions according
' to its product type, series, frame width, call sizes and the answers already chosen. One method
' reads the product values held in winProps and the window-set series in wsProps, then changes
' visibility on the question objects that winProps also holds. When the application configuration
' allows it, each change is recorded through SharedLibrary.AddQAScriptHistory under the same
' numeric id that tags the line. Two client checks are evaluated once through CustomCondition and
' cached on winProps. Some series, and negative call sizes, are handed on to the
' WindowQuestionFiltering_R88549, _R88550 and _R84885 filters. The steps run in a fixed order, so
' a later show overrides an earlier hide of the same answer, and each bulk hide through
' CustomAction comes before the answers it re-shows.
Imports WeltaRia.CommonLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.DataSourceServices
Imports WeltaRia.Interface
Imports WeltaRia.PKLibrary.PKLicense
Imports WeltaRia.PKLibrary.CustomLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering


#Region "The Script Strategy Methods for Product Line: Window"

    ''' <summary>
    ''' Each call applies every rule below in sequence. SourceWindow is used only to build the
    ''' parameters for custom conditions and actions and as an argument to the delegated filters.
    ''' wrapProps is only forwarded. Every decision reads winProps or wsProps. Every visibility
    ''' change is guarded by a null check on its question, so a question the product does not have
    ''' is skipped rather than failing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S20(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        '!Code Converted
        ' Sequence="020"
        '';20	Configurability Infrastructure:	Grids
        '';Root Macro: PK100.SetConfigBase
        '*M2,4=8,Width,>=,110
        '*M5,19=8,Width,>=,110
        '*M2,4=9,Width,>=,105.625
        '*M5,19=9,Width,>=,105.625
        '*M2,4=8,Width,>=,217.4375
        '*M5,19=8,Width,>=,208.6875
        '*M2,4=9,Width,>=,208.6875
        '*M5,19=9,Width,>=,157.0625
        '*M2,4=6,QV278_UnitType_OperatingPanelExteriorView,contains,Center Panel Operating Right
        '*M2,4=6,QV278_UnitType_OperatingPanelExteriorView,contains,Center Panel Operating Left
        '*M5,19=6,QV278_UnitType_OperatingPanelExteriorView,contains,Center Panel Operating Right
        '*M5,19=6,QV278_UnitType_OperatingPanelExteriorView,contains,Center Panel Operating Left
        '*M5,19=8,Width,>=,161.875
        '*M2,4=9,Width,>=,161.875
        '*M5,19=8,Width,>=,158.5
        '*M2,4=9,Width,>=,158.5
        If (winProps.iPType = WeltaRia.ProductTypes.SingleHungWindow AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV95_FrameWidthValue > 105.625F) OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.SingleHungWindow AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV95_FrameWidthValue > 105.625F) OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.SingleHungWindow AndAlso winProps.iSeriesID = 2 AndAlso winProps.DV95_FrameWidthValue > 110.0F) OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.SingleHungWindow AndAlso winProps.iSeriesID = 19 AndAlso winProps.DV95_FrameWidthValue > 110.0F) OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.SliderWindow AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV95_FrameWidthValue > 208.6875F) OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.SliderWindow AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV95_FrameWidthValue > 208.6875F) OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.SliderWindow AndAlso winProps.iSeriesID = 2 AndAlso winProps.DV95_FrameWidthValue > 217.4375F) OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.SliderWindow AndAlso winProps.iSeriesID = 19 AndAlso winProps.DV95_FrameWidthValue > 217.4375F) OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV95_FrameWidthValue > 157.0625F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV95_FrameWidthValue > 157.0625F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 2 AndAlso winProps.DV95_FrameWidthValue > 161.875F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 19 AndAlso winProps.DV95_FrameWidthValue > 161.875F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV95_FrameWidthValue > 158.5F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV95_FrameWidthValue > 158.5F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV95_FrameWidthValue > 158.5F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV95_FrameWidthValue > 158.5F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 2 AndAlso winProps.DV95_FrameWidthValue > 166.0625F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 2 AndAlso winProps.DV95_FrameWidthValue > 166.0625F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 19 AndAlso winProps.DV95_FrameWidthValue > 166.0625F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse _
                (winProps.iPType = WeltaRia.ProductTypes.GardenWindow AndAlso winProps.iSeriesID = 19 AndAlso winProps.DV95_FrameWidthValue > 166.0625F _
                AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") Then
            ' The width limits depend on product type and series. Single hung uses 105.625 for
            ' series 4 and 5 and 110 for series 2 and 19. Slider uses 208.6875 and 217.4375.
            ' Garden windows use 157.0625 and 161.875, or 158.5 and 166.0625 when a center panel
            ' operates. Example: a series 5 garden window 158.0 wide hides LowE-PLUS when a side
            ' panel operates (158.0 > 157.0625) but keeps it with Center Panel Operating Left
            ' (158.0 is not > 158.5). The tests are strict, so a width exactly at a limit keeps
            ' the answer.
            If winProps.Q18_Glass_GlassType IsNot Nothing Then
                ' Only the LowE-PLUS answer is hidden. The question and its other answers keep
                ' whatever visibility they already had.
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "LowE-PLUS") ' 87971
                ' History is written only when CanViewQAScriptHistory is set. The arguments repeat
                ' the rule id, category, question caption, answer and action, so the entry mirrors
                ' the SetVisible call just made.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87971, "Glass", "Glass Type", "LowE-PLUS", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        ' CustomCondition is evaluated lazily. A true CFNotSet flag means the value has not been
        ' computed yet. Once the result is stored, the flag is cleared, so later calls on the same
        ' winProps reuse the cached value instead of calling out again.
        If winProps.CFNotSet_IsClientGroupSytetec Then
            ' A fresh condition parameter wrapping SourceWindow is built for the lookup. The
            ' returned value is used directly as a Boolean in the tests below.
            winProps.CF_IsClientGroupSytetec = CustomCondition("IsClientGroupSytetec", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
            ' Clearing the flag only after the result is stored is what makes the cache work.
            ' Without this line, the custom condition would run again on every call.
            winProps.CFNotSet_IsClientGroupSytetec = False
        End If
        ' The second client check is looked up only when the first is false, because the test
        ' below needs just one of them to be true. When IsClientGroupSytetec is true,
        ' ISUSACLIENTONCADPRICELIST stays uncomputed and its CFNotSet flag stays set.
        If Not winProps.CF_IsClientGroupSytetec AndAlso winProps.CFNotSet_ISUSACLIENTONCADPRICELIST Then
            winProps.CF_ISUSACLIENTONCADPRICELIST = CustomCondition("ISUSACLIENTONCADPRICELIST", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_ISUSACLIENTONCADPRICELIST = False
        End If
        ' Either cached client condition hides LowE-PLUS regardless of product type or width, on
        ' top of the width rule above. Hiding an answer twice leaves it hidden, but both history
        ' ids 87971 and 90384 can be logged in the same call.
        If winProps.CF_IsClientGroupSytetec OrElse winProps.CF_ISUSACLIENTONCADPRICELIST Then
            If winProps.Q18_Glass_GlassType IsNot Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "LowE-PLUS") ' 90384
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(90384, "Glass", "Glass Type", "LowE-PLUS", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        ' 00-898549
        ' Should be in window filter so it fires when the QA's are filtered to insure it remains hidden


        If winProps.iSeriesID = 2 _
                    OrElse winProps.iSeriesID = 19 _
                    OrElse winProps.iSeriesID = 5 _
                    OrElse winProps.iSeriesID = 4 _
                    OrElse winProps.iSeriesID = 6 _
                    Then

            ' WindowQuestionFiltering_R88549 is a regularly calling filter that should be sequenced after: WindowQuestionFiltering_S20
            WindowQuestionFiltering_R88549(SourceWindow, wrapProps, winProps, wsProps)
        End If

        '00-900032
        ' Should be in window filter so it fires when the QA's are filtered to insure it remains hidden
        If winProps.iSeriesID = 24 _
                    OrElse winProps.iSeriesID = 23 _
                    OrElse winProps.iSeriesID = 21 _
                    OrElse winProps.iSeriesID = 22 _
                    Then

            ' WindowQuestionFiltering_R88550 is a regularly calling filter that should be sequenced after: WindowQuestionFiltering_S20
            WindowQuestionFiltering_R88550(SourceWindow, wrapProps, winProps, wsProps)
        End If
        '';Root Macro: PK100.HideForIntOnly
        '*M7<0;16=8,Call Width,<,0
        '*M7<0;16=6,QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer,contains,Yes
        '*M7<0;16=8,Call Height,<,0
        '*M7<0;16=6,QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer,contains,Yes
        If (winProps.DV43_CallWidthValue < 0.0F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse _
            (winProps.DV45_CallHeightValue < 0.0F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then
            ' When internal-only options are "Yes" and either call width or call height is
            ' negative, the work is passed to WindowQuestionFiltering_R84885 with the same four
            ' arguments. Example: call width -1 and height 30 with QV3 "Yes" makes the call. The
            ' same sizes with QV3 "No" do nothing.
            WindowQuestionFiltering_R84885(SourceWindow, wrapProps, winProps, wsProps)
        End If
        '';Root Macro: PK10.DoorPanel_GlassSize
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,20 x 36
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,21 5/8 x 9 3/4 Half Moon
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,21 5/8 X 9 13/16 Half Moon
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,21 5/16 x 15 15/16
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,21 9/16 x 9 7/8 Half Moon
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 8
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 8 1/2
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 9
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 9 Camber Top
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 9 3/8 Camber Top
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 10
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 14 7/16
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 17
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 20 3/4
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 36
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 x 36 Round Top
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 15/16 x 36 Round Top
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,22 1/16 x 37 5/8 Camber Top
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,8 x 6
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,8 x 8
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,25 x 15
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,25 x 17 1/2 Camber Top
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,8 x 36
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,Custom
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,!=,21 x 14 3/4
        '*M1,101=8,DoorLiteGlassIntExtWindowSize,=,Custom
        '*M1,101=8,QV300_DoorPanel_CustomDoorGlassHeightFloatValue,>,37.0
        If (winProps.iPType <> WeltaRia.ProductTypes.Ellipse AndAlso _
            winProps.QV149_DoorPanel_GlassSizeAnswer <> "20 x 36" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "21 5/8 x 9 3/4 Half Moon" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "21 5/8 X 9 13/16 Half Moon" AndAlso
            winProps.QV149_DoorPanel_GlassSizeAnswer <> "21 5/16 x 15 15/16" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "21 9/16 x 9 7/8 Half Moon" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 8" AndAlso _
            winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 8 1/2" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 9" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 9 Camber Top" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 9 3/8 Camber Top" AndAlso _
            winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 10" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 14 7/16" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 17" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 20 3/4" AndAlso _
            winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 36" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 36 Round Top" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 15/16 x 36 Round Top" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 1/16 x 37 5/8 Camber Top" AndAlso _
            winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 x 6" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 x 8" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "25 x 15" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "25 x 17 1/2 Camber Top" AndAlso _
            winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 x 36" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "Custom" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "21 x 14 3/4") OrElse _
        (winProps.QV149_DoorPanel_GlassSizeAnswer = "Custom" AndAlso winProps.QV300_DoorPanel_CustomDoorGlassHeightFloatValue > 37.0F) Then
            ' Annealed is hidden in two cases. The first is a non-Ellipse unit whose glass size
            ' equals none of the listed sizes; Custom is in that list, so a Custom size never
            ' takes this path. The second is a Custom size taller than 37 on any product type,
            ' Ellipse included, because that test sits outside the Ellipse check. Example: Custom
            ' at 40.0 hides Annealed, while Custom at exactly 37.0 does not.
            If winProps.Q147_DoorPanel_StandardGlassStrength IsNot Nothing Then
                winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(False, "Annealed") ' 56008 
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The history entry records the Door Panel category even though the answer
                    ' hidden belongs to the standard glass strength question.
                    SharedLibrary.AddQAScriptHistory(56008, "Door Panel", "Standard Glass Strength", "Annealed", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        '';Root Macro: PK3.SidelitePanel_SideliteGlassSizeType
        '*M39=6,QV35_UnitType_DirectSetSideliteOptionsAnswer,contains,Steel Sidelite
        '*M1,39=8,QV65_SidelitePanel_SideliteGlassSizeAnswer,=,Custom
        '*M1,39=6,QV53_UnitType_OperationVentingAnswer,=,Semi Operational Sidelite
        If (winProps.iPType = WeltaRia.ProductTypes.Sidelite AndAlso winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso _
            winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = "Custom") OrElse _
            (winProps.QV53_UnitType_OperationVentingAnswer = "Semi Operational Sidelite") Then
            ' Non-Tempered is hidden in two cases: a Sidelite product with Steel Sidelite and a
            ' Custom glass size, or Semi Operational Sidelite venting on any product, since that
            ' second test does not check the product type.
            If winProps.Q148_SidelitePanel_SideliteStandardGlassStrength IsNot Nothing Then
                winProps.Q148_SidelitePanel_SideliteStandardGlassStrength.Answers.SetVisible(False, "Non-Tempered") ' 57821
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57821, "Sidelite Panel", "Sidelite Standard Glass Strength", "Non-Tempered", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        '';Root Macro: PK105.SetConfigBase
        '*M1=21,QV280_Glass_GlassStrength,contains,Unanswered

        If winProps.iPType <> WeltaRia.ProductTypes.Ellipse AndAlso winProps.Q280_Glass_GlassStrength IsNot Nothing Then
            ' Unanswered is removed from Glass Strength for every product type except Ellipse. For
            ' an Ellipse this question is left untouched by this method.
            winProps.Q280_Glass_GlassStrength.Answers.SetVisible(False, "Unanswered") ' 56027
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(56027, "Glass", "Glass Strength", "Unanswered", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
            End If
        End If
        ' 00-1003690
        ' also, 00-1037302
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Exterior Set Only, Single
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Exterior Set Only, Thermo
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Interior Set Only, Single
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Interior Set Only, Thermo
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Single Exterior & Interior
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Thermo Exterior & Interior
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Thermo Exterior Single Interior
        '';00-1029605
        '*M1!=8,DisplayType,=,UnitTypeQuestion
        '*M1=17,ProductType,=,Door
        If winProps.iPType = WeltaRia.ProductTypes.Ellipse Then
            ' For an Ellipse the glazing method list is narrowed to sealed units: seven glazing
            ' answers are hidden one by one and three sealed-unit answers are shown. Each step
            ' repeats the null check, so the whole block has no effect when the question is
            ' absent.
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Exterior Set Only, Single") ' 56016
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56016, "Glass", "Glazing Method", "Exterior Set Only, Single", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Exterior Set Only, Thermo") ' 56017
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56017, "Glass", "Glazing Method", "Exterior Set Only, Thermo", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Interior Set Only, Single") ' 56018
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56018, "Glass", "Glazing Method", "Interior Set Only, Single", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Interior Set Only, Thermo") ' 56019
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56019, "Glass", "Glazing Method", "Interior Set Only, Thermo", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Single Exterior & Interior") ' 56020
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56020, "Glass", "Glazing Method", "Single Exterior & Interior", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Thermo Exterior & Interior") ' 56021
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56021, "Glass", "Glazing Method", "Thermo Exterior & Interior", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Thermo Exterior Single Interior") ' 56022
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56022, "Glass", "Glazing Method", "Thermo Exterior Single Interior", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                ' Showing the three sealed-unit answers explicitly makes them visible even if they
                ' were hidden before this call, because SetVisible(True) runs after the hides.
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(True, "Double - Sealed Unit") ' 56023
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56023, "Glass", "Glazing Method", "Double - Sealed Unit", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(True, "Laminated - Sealed Unit") ' 56024
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56024, "Glass", "Glazing Method", "Laminated - Sealed Unit", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(True, "Triple - Sealed Unit") ' 56025
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56025, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
        End If
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Exterior Set Only, Single
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Single Exterior & Interior
        If winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OrElse _
            winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" Then
            ' The custom action hides all exterior panel glass answers, and Clear is re-shown
            ' right after it. Swapping these two steps would leave Clear hidden. Only the two
            ' single-glazed exterior methods reach this block.
            CustomAction("HideAllAnswersExteriorPanelGlassType", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q283_Glass_ExteriorPanelGlassType IsNot Nothing Then
                ' Clear is the one exterior answer guaranteed back after the bulk hide. Other
                ' answers return only through the internal-only rule that follows.
                winProps.Q283_Glass_ExteriorPanelGlassType.Answers.SetVisible(True, "Clear") ' 55973
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(55973, "Glass", "Exterior Panel Glass Type", "Clear", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
        End If
        '00-1004081	
        '*M3=6,QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer,contains,Yes
        '*M3=6,QV279_Glass_GlazingMethodAnswer,contains,Single Exterior & Interior
        '*M3=6,QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer,contains,Yes
        '*M3=6,QV279_Glass_GlazingMethodAnswer,contains,Exterior Set Only, Single
        If (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior") _
                OrElse (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single") Then
            ' With internal-only options set to "Yes", Bronze and Grey are added back beside
            ' Clear. This block must stay after the bulk hide, or the hide would remove them
            ' again. Example: QV3 "Yes" with Exterior Set Only, Single leaves Clear, Bronze and
            ' Grey visible. QV3 "No" leaves only Clear.
            If winProps.Q283_Glass_ExteriorPanelGlassType IsNot Nothing Then
                winProps.Q283_Glass_ExteriorPanelGlassType.Answers.SetVisible(True, "Bronze") ' 72251
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72251, "Glass", "Exterior Panel Glass Type", "Bronze", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
            If winProps.Q283_Glass_ExteriorPanelGlassType IsNot Nothing Then
                winProps.Q283_Glass_ExteriorPanelGlassType.Answers.SetVisible(True, "Grey") ' 72252
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72252, "Glass", "Exterior Panel Glass Type", "Grey", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
        End If
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Interior Set Only, Thermo
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Interior Set Only, Single
        '*M1=17,ProductType,=,Door
        If winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" OrElse _
            winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Ellipse Then
            ' Here the whole Exterior Panel Glass Type question is hidden, not one answer. This
            ' happens for either interior-set-only method or for any Ellipse, whatever its glazing
            ' answer.
            If winProps.Q283_Glass_ExteriorPanelGlassType IsNot Nothing Then
                winProps.Q283_Glass_ExteriorPanelGlassType.Visible = False ' 55979
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The history call passes an empty answer because no single answer is involved
                    ' when the question itself is hidden.
                    SharedLibrary.AddQAScriptHistory(55979, "Glass", "Exterior Panel Glass Type", "", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Thermo Exterior Single Interior
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Single Exterior & Interior
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Interior Set Only, Single
        If winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" OrElse _
            winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OrElse _
            winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single" Then
            ' Bulk-hides the interior panel glass answers for the three methods that glaze the
            ' interior with single glass. The two blocks that follow re-show answers and depend on
            ' running after this one.
            CustomAction("HideAllAnswersInteriorPanelGlassType", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Interior Set Only, Single
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Single Exterior & Interior
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Thermo Exterior Single Interior
        If winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior" OrElse _
            winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single" OrElse _
            winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" Then
            ' This uses the same three methods as the bulk hide above, so Clear is always restored
            ' whenever that hide ran.
            If winProps.Q288_Glass_InteriorPanelGlassType IsNot Nothing Then
                winProps.Q288_Glass_InteriorPanelGlassType.Answers.SetVisible(True, "Clear") ' 55977
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(55977, "Glass", "Interior Panel Glass Type", "Clear", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
        End If
        '00-1004081
        '*M3=6,QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer,contains,Yes
        '*M3=6,QV279_Glass_GlazingMethodAnswer,contains,Single Exterior & Interior
        '*M3=6,QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer,contains,Yes
        '*M3=6,QV279_Glass_GlazingMethodAnswer,contains,Interior Set Only, Single
        '*M3=6,QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer,contains,Yes
        '*M3=6,QV279_Glass_GlazingMethodAnswer,contains,Thermo Exterior Single Interior
        If (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Single Exterior & Interior") OrElse _
                    (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Interior Set Only, Single") OrElse _
                    (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV279_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior") Then
            ' This mirrors the exterior rule: Bronze and Grey come back for interior glass only
            ' when internal-only options are "Yes". Example: Thermo Exterior Single Interior with
            ' QV3 "Yes" leaves Clear, Bronze and Grey visible.
            If winProps.Q288_Glass_InteriorPanelGlassType IsNot Nothing Then
                winProps.Q288_Glass_InteriorPanelGlassType.Answers.SetVisible(True, "Bronze") ' 72253
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72253, "Glass", "Interior Panel Glass Type", "Bronze", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
            If winProps.Q288_Glass_InteriorPanelGlassType IsNot Nothing Then
                winProps.Q288_Glass_InteriorPanelGlassType.Answers.SetVisible(True, "Grey") ' 72254
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72254, "Glass", "Interior Panel Glass Type", "Grey", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
        End If
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Exterior Set Only, Single
        '*M1=6,QV279_Glass_GlazingMethodAnswer,contains,Exterior Set Only, Thermo
        '*M1=17,ProductType,=,Door
        If winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" OrElse _
            winProps.QV279_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" OrElse _
            winProps.iPType = WeltaRia.ProductTypes.Ellipse Then
            ' The interior question as a whole is hidden for exterior-set-only glazing or any
            ' Ellipse. For an Ellipse, both panel glass questions therefore end up hidden, since
            ' the exterior one was hidden above.
            If winProps.Q288_Glass_InteriorPanelGlassType IsNot Nothing Then
                winProps.Q288_Glass_InteriorPanelGlassType.Visible = False ' 55981
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(55981, "Glass", "Interior Panel Glass Type", "", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        '**WQF
        '*M1!=6,QV287_Glass_ExteriorPanelGlassTypeAnswer,=,Custom
        '*M1!=6,QV292_Glass_InteriorPanelGlassTypeAnswer,=,Custom
        '*M1!=6,QV18_Glass_GlassTypeAnswer,=,Custom
        If winProps.QV287_Glass_ExteriorPanelGlassTypeAnswer <> "Custom" AndAlso winProps.QV292_Glass_InteriorPanelGlassTypeAnswer <> "Custom" AndAlso winProps.QV18_Glass_GlassTypeAnswer <> "Custom" Then
            ' Custom Color Type stays visible only while at least one of the exterior panel,
            ' interior panel or main glass type answers is exactly "Custom". Otherwise the whole
            ' question is hidden.
            If winProps.Q301_Glass_CustomColorType IsNot Nothing Then
                winProps.Q301_Glass_CustomColorType.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The logged id 55995 is the only record of this rule, since the hiding line
                    ' carries no id of its own.
                    SharedLibrary.AddQAScriptHistory(55995, "Glass", "Custom Color Type", "", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        '	*M1=6,QV302_UnitType_AssemblyAnswer,contains,Knocked Down
        '*QV278_UnitType_OperatingPanelExteriorView *Question
        If winProps.QV302_UnitType_AssemblyAnswer = "Knocked Down" Then
            ' Knocked Down assembly hides both center-panel operating answers for any product
            ' type. The internal-only rule further down can show them again.
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Center Panel Operating Left") ' 67159
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67159, "Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Left", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Center Panel Operating Right") ' 67160
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(67160, "Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Right", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        '*cont	95685	qa	*M1!=25,ProductType,=,Garden Window
        '*cont	95685	qa	*M1=8,SeriesID,!=,Evolution Terra Cotta
        '*M1!=25,ProductType,=,Garden Window
        '*M1=8,SeriesID,!=,EvolutionPXV
        If winProps.iPType <> WeltaRia.ProductTypes.GardenWindow OrElse winProps.iSeriesID = 1 OrElse _
            winProps.iSeriesID = 18 Then
            ' The center-panel answers are hidden for every product that is not a garden window,
            ' and for garden windows in series 1 or 18. Example: a series 5 garden window keeps
            ' them here, while a series 5 slider loses them.
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Center Panel Operating Left") '  86255
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(86255, "Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Left", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Center Panel Operating Right") ' 86256
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(86256, "Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Right", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        '*cont	95685	qa	*M1!=8,SeriesID,=,Evolution Terra Cotta
        '*cont	95685	qa	*M1!=8,SeriesID,=,EvolutionPXV
        '*cont	95685	qa	*M1=3,ShowAdditionalOptionsLimited,=,Yes
        '*M1!=8,SeriesID,=,EvolutionPXV
        '*M3=6,QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer,contains,Yes
        If winProps.iSeriesID <> 19 _
                AndAlso winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 1 _
                AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' This re-show runs after both hides above and overrides them. With internal-only
            ' options "Yes" and a series other than 1, 18 or 19, both center-panel answers become
            ' visible even for Knocked Down units or non-garden products. Example: a series 5
            ' Knocked Down slider with QV3 "Yes" is hidden twice above and ends visible. In series
            ' 19, an earlier hide stays in effect.
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(True, "Center Panel Operating Left") '  66683
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66683, "Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Left", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(True, "Center Panel Operating Right") ' 66684
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66684, "Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Right", SharedLibrary.QAHistoryActions.VisibleTrue, "", winProps.oWindow)
                End If
            End If
        End If
        '*M2!=25,BaseProductType,=,Garden Window
        '*M2!=1,SeriesID,=,EvolutionPXV
        '*M16=6,QV258_Garden_DoorModelAnswer,contains,Eclispe
        '*M16=6,QV258_Garden_DoorModelAnswer,contains,Select
        '*M16=6,QV258_Garden_DoorModelAnswer,contains,Pro
        '*M16=6,QV258_Garden_DoorModelAnswer,contains,Extra
        '*M16=6,QV258_Garden_DoorModelAnswer,contains,Deluxe
        If winProps.iBasePType <> WeltaRia.ProductTypes.GardenWindow _
            AndAlso wsProps.iWSSeries <> 1 AndAlso wsProps.iWSSeries <> 18 OrElse _
            (winProps.QV258_Garden_DoorModelAnswer = "Eclispe" OrElse _
            winProps.QV258_Garden_DoorModelAnswer = "Select" OrElse _
            winProps.QV258_Garden_DoorModelAnswer = "Pro" OrElse _
            winProps.QV258_Garden_DoorModelAnswer = "Extra" OrElse _
            winProps.QV258_Garden_DoorModelAnswer = "Deluxe") Then
            ' Visual Basic binds AndAlso tighter than OrElse. The test is therefore: base type not
            ' a garden window and window-set series neither 1 nor 18, or a door model of Eclispe,
            ' Select, Pro, Extra or Deluxe. Example: a base garden window in set series 5 with
            ' model "Pro" hides the answer, while the same unit with any other model keeps it. The
            ' series here comes from wsProps, not winProps.iSeriesID.
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Left & Right Operating Panels") ' 13828
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(13828, "Unit Type", "Operating Panel (Exterior View)", "Left & Right Operating Panels", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
        '*M2!=1,SeriesID,=,EvolutionPXV
        '*M1=26,GardenWindowType,contains,2LITE
        If wsProps.iWSSeries <> 1 AndAlso wsProps.iWSSeries <> 18 OrElse winProps.iBasePType <> WeltaRia.ProductTypes.SingleHungWindow Then
            ' By the same precedence, the 2LITE answer survives only when the window-set series is
            ' 1 or 18 and the base product type is SingleHungWindow. Any other combination hides
            ' it. Example: a series 18 slider base hides it, while a series 1 single hung base
            ' keeps it.
            If winProps.Q278_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                winProps.Q278_UnitType_OperatingPanelExteriorView.Answers.SetVisible(False, "Left & Right Operating Panels (2LITE)") ' 69624
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' This is the last step of the method, so no later rule here can make the
                    ' 2LITE answer visible again within the same call.
                    SharedLibrary.AddQAScriptHistory(69624, "Unit Type", "Operating Panel (Exterior View)", "Left & Right Operating Panels (2LITE)", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region
End Class
