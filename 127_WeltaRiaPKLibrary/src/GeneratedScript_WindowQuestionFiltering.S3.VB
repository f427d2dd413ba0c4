Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services
Imports ZALDETIA.Interfaces
Imports System.Data.SqlClient
Imports ZALDETIA.Job
Imports System.Data.OleDb
Imports ZALDETIA.Services.Data
Imports App.Data.Entities
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports WeltaRia.PKLibrary.ZALDETIACustomMethods.BD

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

<JitInPKCachingAttribute()> _
Private Sub WindowQuestionFiltering_S3(ByVal SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)
                '''apply filters based on the properties of the window
            
                
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If Not winProps.Q51_UnitType_SwingOrientation Is Nothing Then
                        winProps.Q51_UnitType_SwingOrientation.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34393, "Unit Type", "Swing Orientation", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q47_UnitType_MullingConstructionMethod Is Nothing Then
                        winProps.Q47_UnitType_MullingConstructionMethod.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(25573, "Unit Type", "Mulling Construction Method", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC")) Then
                    If Not winProps.Q82_Frame_FrameThickness Is Nothing Then
                        winProps.Q82_Frame_FrameThickness.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(11150, "Frame", "Frame Thickness", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If Not winProps.Q114_Frame_SillExtension Is Nothing Then
                        winProps.Q114_Frame_SillExtension.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(57822, "Frame", "Sill Extension", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q116_Frame_SillExtensionLength Is Nothing Then
                        winProps.Q116_Frame_SillExtensionLength.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(57823, "Frame", "Sill Extension Length", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If True Then
                    If Not winProps.Q93_Frame_ThermalBreakColor Is Nothing Then
                        winProps.Q93_Frame_ThermalBreakColor.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(60622, "Frame", "Thermal Break Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((((((((((((winProps.iShape <> WindowTypes.FixedPicture) AndAlso (winProps.iShape <> WindowTypes.Azurall)) AndAlso (winProps.iShape <> WindowTypes.D2_Azurall)) AndAlso (winProps.iShape <> WindowTypes.D4_Azurall)) AndAlso (winProps.iShape <> WindowTypes.Picture2Pane)) AndAlso (winProps.iShape <> WindowTypes.D3_Azurall)) AndAlso (winProps.iShape <> WindowTypes.D6_Azurall)) AndAlso (winProps.iShape <> WindowTypes.DH6_Azurall)) AndAlso (winProps.iShape <> WindowTypes.RoundTop)) AndAlso (winProps.iShape <> WindowTypes.LeftHeroTrap)) AndAlso (winProps.iShape <> WindowTypes.RightHeroTrap)) AndAlso (winProps.iShape <> WindowTypes.Sidelight)) Then
                    If Not winProps.Q314_Frame_InteriorPVCJTrim34 Is Nothing Then
                        winProps.Q314_Frame_InteriorPVCJTrim34.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(66400, "Frame", "Interior PVC ""J"" Trim 3/4""", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If Not winProps.Q73_Frame_Weatherstrip Is Nothing Then
                        winProps.Q73_Frame_Weatherstrip.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34394, "Frame", "Weatherstrip", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q253_Frame_WeatherstripColor Is Nothing Then
                        winProps.Q253_Frame_WeatherstripColor.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34395, "Frame", "Weatherstrip Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                        winProps.Q110_Frame_SillDepth.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34396, "Frame", "Sill Depth", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC")) Then
                    If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
                        winProps.Q85_Frame_PVCMultipurposemoulding.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34398, "Frame", "PVC Multipurpose moulding", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC")) Then
                    If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
                        winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Aluminum Capping Clip")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(86219, "Frame", "PVC Multipurpose moulding", "Aluminum Capping Clip", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If Not winProps.Q108_Frame_SillHornLength Is Nothing Then
                        winProps.Q108_Frame_SillHornLength.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34399, "Frame", "Sill Horn Length", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q112_Frame_SillExtendedtositbrickmould Is Nothing Then
                        winProps.Q112_Frame_SillExtendedtositbrickmould.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34400, "Frame", "Sill Extended to sit brickmould", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.iShape = WindowTypes.FixedPicture)) AndAlso (winProps.DV95_FrameWidthValue > 106.0!)) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Wood")) OrElse ((((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.iShape = WindowTypes.FixedPicture)) AndAlso (winProps.DV16_FrameHeightValue > 106.0!)) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Wood")) Then
                    If Not winProps.Q31_Frame_ExteriorFrameMaterial Is Nothing Then
                        winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "PVC")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(74915, "Frame", "Exterior Frame Material", "PVC", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC")) Then
                    If Not winProps.Q31_Frame_ExteriorFrameMaterial Is Nothing Then
                        winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Wood")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34401, "Frame", "Exterior Frame Material", "Wood", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If winProps.CFNotSet_IsBaseProductSlidingDoor Then
                        winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                        winProps.CFNotSet_IsBaseProductSlidingDoor = False
                    End If
                    If winProps.CF_IsBaseProductSlidingDoor Then
                        If Not winProps.Q82_Frame_FrameThickness Is Nothing Then
                            winProps.Q82_Frame_FrameThickness.Answers.SetVisible(False, "1 1/2""")
                            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(74895, "Frame", "Frame Thickness", "1 1/2""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                        End If
                        If Not winProps.Q82_Frame_FrameThickness Is Nothing Then
                            winProps.Q82_Frame_FrameThickness.Answers.SetVisible(False, "1 5/8""")
                            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(74896, "Frame", "Frame Thickness", "1 5/8""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                        End If
                    End If
                End If
                
                If (((winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered") OrElse (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only")) OrElse (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")) Then
                    If Not winProps.Q99_Frame_BrickmouldInstallation Is Nothing Then
                        winProps.Q99_Frame_BrickmouldInstallation.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(65862, "Frame", "Brickmould Installation", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")) Then
                    If winProps.CFNotSet_IsBaseProductSlidingDoor Then
                        winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                        winProps.CFNotSet_IsBaseProductSlidingDoor = False
                    End If
                    If winProps.CF_IsBaseProductSlidingDoor Then
                        If Not winProps.Q27_Frame_TransomFrameMaterial Is Nothing Then
                            winProps.Q27_Frame_TransomFrameMaterial.Answers.SetVisible(False, "Wood")
                            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(66181, "Frame", "Transom Frame Material", "Wood", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                        End If
                    End If
                End If
                
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If Not winProps.Q147_DoorPanel_StandardGlassStrength Is Nothing Then
                        winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(False, "Laminated")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(42591, "Door Panel", "Standard Glass Strength", "Laminated", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q137_DoorPanel_StandardGlazingMethod Is Nothing Then
                        winProps.Q137_DoorPanel_StandardGlazingMethod.Answers.SetVisible(False, "Clear Vent")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(41967, "Door Panel", "Standard Glazing Method", "Clear Vent", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q137_DoorPanel_StandardGlazingMethod Is Nothing Then
                        winProps.Q137_DoorPanel_StandardGlazingMethod.Answers.SetVisible(False, "Low E/Argon Vent")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(41968, "Door Panel", "Standard Glazing Method", "Low E/Argon Vent", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q42_DoorPanel_EdgeCapand18lockblock Is Nothing Then
                        winProps.Q42_DoorPanel_EdgeCapand18lockblock.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34397, "Door Panel", "Edge Cap and 18"" lock block", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q181_DoorPanel_CustomGlassCutOutLocation Is Nothing Then
                        winProps.Q181_DoorPanel_CustomGlassCutOutLocation.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(34406, "Door Panel", "Custom Glass Cut-Out Location", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Wood")) Then
                    If winProps.CFNotSet_IsBaseProductHingeDoor Then
                        winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                        winProps.CFNotSet_IsBaseProductHingeDoor = False
                    End If
                    If winProps.CF_IsBaseProductHingeDoor Then
                        CustomAction("SynchFrameThickness", New CustomWindowQuestionFilterActionParam(SourceWindow))
                    End If
                End If
                
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer <> "Welded PVC")) Then
                    If Not winProps.Q319_BaseColor_BaseColor Is Nothing Then
                        winProps.Q319_BaseColor_BaseColor.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(66068, "Base Color", "Base Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q319_BaseColor_BaseColor Is Nothing Then
                        winProps.Q319_BaseColor_BaseColor.Answers.SetVisible(False, "Cream White #137")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(66306, "Base Color", "Base Color", "Cream White #137", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC")) AndAlso (winProps.QV68_Frame_ExteriorFrameMaterialAnswer <> "Aluminum Capped Outside")) OrElse (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer <> "Welded PVC")) AndAlso (winProps.QV68_Frame_ExteriorFrameMaterialAnswer <> "Aluminum Capped Outside")) Then
                    If Not winProps.Q322_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                        winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(66067, "Base Color", "Exterior Aluminum Base Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (((((((winProps.iBasePType <> ProductTypes.DoorPrehung) AndAlso (winProps.iBasePType <> ProductTypes.TwoPanelSlidingDoor)) AndAlso (winProps.iBasePType <> ProductTypes.ThreePanelSlidingDoor)) AndAlso (winProps.iBasePType <> ProductTypes.HingeDoor)) AndAlso (winProps.iBasePType <> ProductTypes.PatioDoor)) AndAlso (winProps.iBasePType <> ProductTypes.SpecialtyPatioDoor)) AndAlso (winProps.iBasePType <> ProductTypes.VeroDoor)) Then
                    If winProps.CFNotSet_IsBaseProduct2Plus2 Then
                        winProps.CF_IsBaseProduct2Plus2 = CustomCondition("IsBaseProduct2Plus2", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                        winProps.CFNotSet_IsBaseProduct2Plus2 = False
                    End If
                    If Not winProps.CF_IsBaseProduct2Plus2 Then
                        If Not winProps.Q322_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                            winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "White #137 (Cream)")
                            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(73470, "Base Color", "Exterior Aluminum Base Color", "White #137 (Cream)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                        End If
                    End If
                End If
                
                If ((winProps.iBasePType = ProductTypes.DoorPrehung) AndAlso (winProps.iShape <> WindowTypes.FixedPicture)) OrElse (winProps.QV27_Frame_TransomFrameMaterialAnswer <> "Welded PVC") Then
                    If Not winProps.Q322_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                        winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Black (K-90421)")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(89807, "Base Color", "Exterior Aluminum Base Color", "Black (K-90421)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q322_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                        winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Commercial Brown (K-7390)")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(89808, "Base Color", "Exterior Aluminum Base Color", "Commercial Brown (K-7390)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                    If Not winProps.Q322_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                        winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "White (K-1285)")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(89809, "Base Color", "Exterior Aluminum Base Color", "White (K-1285)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If winProps.CFNotSet_IsBaseProduct2Plus2 Then
                    winProps.CF_IsBaseProduct2Plus2 = CustomCondition("IsBaseProduct2Plus2", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsBaseProduct2Plus2 = False
                End If
                If winProps.CF_IsBaseProduct2Plus2 Then
                    WindowQuestionFiltering_R73472(SourceWindow, wrapProps, winProps, wsProps)
                End If
                
                If (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.DV95_FrameWidthValue > 130.0!)) AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Transom")) OrElse (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.DV16_FrameHeightValue > 130.0!)) AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Transom")) Then
                    If Not winProps.Q147_DoorPanel_StandardGlassStrength Is Nothing Then
                        winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(False, "Annealed")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(73188, "Door Panel", "Standard Glass Strength", "Annealed", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If winProps.CFNotSet_IsTexturedGlassAvailableBySize Then
                    winProps.CF_IsTexturedGlassAvailableBySize = CustomCondition("IsTexturedGlassAvailableBySize", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsTexturedGlassAvailableBySize = False
                End If
                If Not winProps.CF_IsTexturedGlassAvailableBySize Then
                    WindowQuestionFiltering_R74906(SourceWindow, wrapProps, winProps, wsProps)
                End If
                
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If Not winProps.Group19_Hardware Is Nothing Then
                        winProps.Group19_Hardware.Questions.HideAllQuestions()
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(9233, "Hardware", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (((((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.iShape = WindowTypes.FixedPicture)) AndAlso (winProps.DV95_FrameWidthValue > 106.0!)) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)")) OrElse (((((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.iShape = WindowTypes.FixedPicture)) AndAlso (winProps.DV16_FrameHeightValue > 106.0!)) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)")) Then
                    If Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing Then
                        winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Answers.SetVisible(False, "Extend all to the exterior")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(74911, "Frame", "Custom Exterior Jamb Extension Width", "Extend all to the exterior", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If Not winProps.Q111_Frame_HandicappedSillDepth Is Nothing Then
                        winProps.Q111_Frame_HandicappedSillDepth.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(43679, "Frame", "Handicapped Sill Depth", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (((((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.iShape = WindowTypes.FixedPicture)) AndAlso (winProps.DV95_FrameWidthValue > 106.0!)) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)")) OrElse (((((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.iShape = WindowTypes.FixedPicture)) AndAlso (winProps.DV16_FrameHeightValue > 106.0!)) AndAlso (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Wood")) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)")) Then
                    If Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing Then
                        winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Answers.SetVisible(False, "Custom")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(74912, "Frame", "Custom Exterior Jamb Extension Width", "Custom", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")) Then
                    If (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC") Then
                        WindowQuestionFiltering_R66484(SourceWindow, wrapProps, winProps, wsProps)
                    End If
                End If
                
                If (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Transom")) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Trimlite Complete Line Glass")) OrElse (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Transom")) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Specialty Complete Line Glass")) Then
                    If Not winProps.Q147_DoorPanel_StandardGlassStrength Is Nothing Then
                        winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(False, "Laminated")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(42579, "Door Panel", "Standard Glass Strength", "Laminated", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Transom")) AndAlso ((Not String.IsNullOrEmpty(winProps.QV123_DoorPanel_DoorGlassFamilyAnswer)) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer.IndexOf("Trimlite", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Transom")) AndAlso ((Not String.IsNullOrEmpty(winProps.QV123_DoorPanel_DoorGlassFamilyAnswer)) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer.IndexOf("Specialty", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Transom")) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Vitre-Art Complete Line Glass")) OrElse (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Transom")) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "ODL Complete Line Glass")) Then
                    If Not winProps.Q147_DoorPanel_StandardGlassStrength Is Nothing Then
                        winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(False, "Annealed")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(42583, "Door Panel", "Standard Glass Strength", "Annealed", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If True Then
                    If Not winProps.Q51_UnitType_SwingOrientation Is Nothing Then
                        winProps.Q51_UnitType_SwingOrientation.Answers.SetVisible(False, "Outswing")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(59933, "Unit Type", "Swing Orientation", "Outswing", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (winProps.iPType = ProductTypes.DoorPrehung) Then
                    If Not winProps.Q10_UnitType_CommodityDoor Is Nothing Then
                        winProps.Q10_UnitType_CommodityDoor.Visible = False
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(43678, "Unit Type", "Commodity Door", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit")) Then
                    If Not winProps.Q147_DoorPanel_StandardGlassStrength Is Nothing Then
                        winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(False, "Annealed")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(88190, "Door Panel", "Standard Glass Strength", "Annealed", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
                If (((winProps.iPType = ProductTypes.DoorPrehung) AndAlso ((Not String.IsNullOrEmpty(winProps.QV123_DoorPanel_DoorGlassFamilyAnswer)) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer.IndexOf("Novatech", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso ((Not String.IsNullOrEmpty(winProps.QV123_DoorPanel_DoorGlassFamilyAnswer)) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer.IndexOf("Verre", StringComparison.InvariantCultureIgnoreCase) >= 0)))) OrElse ((winProps.iPType = ProductTypes.DoorPrehung) AndAlso ((Not String.IsNullOrEmpty(winProps.QV123_DoorPanel_DoorGlassFamilyAnswer)) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer.IndexOf("Vitre", StringComparison.InvariantCultureIgnoreCase) >= 0))) Then
                    If Not winProps.Q156_DoorPanel_EnergeticGlass Is Nothing Then
                        winProps.Q156_DoorPanel_EnergeticGlass.Answers.SetVisible(False, "Clear")
                        If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) = True Then SharedLibrary.AddQAScriptHistory(57174, "Door Panel", "Energetic Glass", "Clear", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)

                    End If
                End If
                
        
            End Sub
End Class
