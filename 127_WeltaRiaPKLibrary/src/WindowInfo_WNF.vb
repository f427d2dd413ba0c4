' Resolves the Frame questions of a window into fields and keeps the current answers of some of
' them as plain values for later reads. InitQuestions2 works in three passes. First it reads each
' question by display name from the window's own Frame group. Then, when the window has a parent,
' it asks the parent's FindQuestion for every field the first pass left Nothing. Last, it copies
' the answers of the questions that were found into the QV fields. Group13_Frame and the Q and QV
' fields are members of WindowInfo_WNF rather than locals, so later readers see whatever the most
' recent call left in them.
Imports WeltaRia
Imports ZALDETIA.Language
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.CommonLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    Partial Private Class WindowInfo_WNF
#Region "Questions"
		#Region "Non-conditional..."
		''' <summary>
		''' Fills the Frame question fields and their cached answers for oWindow. The steps must run
		''' in this order. The parent fallback tests each field for Nothing, so it can only act
		''' after the own-group pass. The answer caching reads the fields, so it must come last to
		''' pick up questions that were found only through the parent. Calling it again re-runs all
		''' three passes against the current oWindow, and nothing is cleared first.
		''' </summary>
		<JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            ' With no window there is nothing to look up, so every field, including Group13_Frame
            ' and all cached answers, stays exactly as an earlier call left it.
            If oWindow Is Nothing Then Return
			' The group is looked up by display name on every call and stored in a field,
			' replacing any group from a previous call. When the result is Nothing, the whole
			' own-group pass below is skipped and the Q fields keep their previous values. The
			' parent pass then fills only those that are still Nothing, so a field set by an
			' earlier call is not refreshed.
			Group13_Frame = oWindow.QuestionGroups("Frame")
			If Group13_Frame IsNot Nothing Then
				' Each question is fetched by its exact display name from the Frame group, so a
				' name that differs from the one the group holds leaves the field without the
				' intended question. Whatever the indexer yields is stored as is. Any field left
				' Nothing here becomes a candidate for the parent lookup further down.
				Q14_Frame_SillType = Group13_Frame.Questions("Sill Type")
				Q27_Frame_TransomFrameMaterial = Group13_Frame.Questions("Transom Frame Material")
				Q31_Frame_ExteriorFrameMaterial = Group13_Frame.Questions("Exterior Frame Material")
				' Several fields are filled from the same display name: Q31 and Q68 both read
				' Exterior Frame Material, and the same happens for Weatherstrip, Sill Type, Sill
				' Depth, Sill Extension and Brickmould Installation below. Each field gets its own
				' lookup, but only one field of each such pair feeds a cached answer later; here
				' Q68 does and Q31 does not.
				Q68_Frame_ExteriorFrameMaterial = Group13_Frame.Questions("Exterior Frame Material")
				Q73_Frame_Weatherstrip = Group13_Frame.Questions("Weatherstrip")
				Q74_Frame_CustomExteriorJambExtensionWidth = Group13_Frame.Questions("Custom Exterior Jamb Extension Width")
				Q75_Frame_OtherJambExtensionWidth = Group13_Frame.Questions("Other Jamb Extension Width")
				' Jamb Width is fetched into two fields: Q76 here, whose backend answer name is
				' cached later, and Q119 further down, whose numeric value is cached instead.
				' Every field with the FreeNumeric suffix is the one read through
				' CurrentFloatValue. The same name pairing applies to Base Jamb Depth, Custom Jamb
				' Overall Width, Custom Exterior Jamb Extension Depth and Brickmould Width (tip to
				' tip).
				Q76_Frame_JambWidth = Group13_Frame.Questions("Jamb Width")
				Q77_Frame_CustomJambOverallWidth = Group13_Frame.Questions("Custom Jamb Overall Width")
				Q78_Frame_CustomInteriorJambExtensionWidth = Group13_Frame.Questions("Custom Interior Jamb Extension Width")
				Q79_Frame_BaseJambDepth = Group13_Frame.Questions("Base Jamb Depth")
				Q80_Frame_InteriorJambExtensionApplicationMethod = Group13_Frame.Questions("Interior Jamb Extension Application Method")
				Q81_Frame_CustomExteriorJambExtensionWidth = Group13_Frame.Questions("Custom Exterior Jamb Extension Width")
				Q82_Frame_FrameThickness = Group13_Frame.Questions("Frame Thickness")
				Q83_Frame_CustomExteriorJambExtensionDepth = Group13_Frame.Questions("Custom Exterior Jamb Extension Depth")
				Q84_Frame_WoodExtensionType = Group13_Frame.Questions("Wood Extension Type")
				Q85_Frame_PVCMultipurposemoulding = Group13_Frame.Questions("PVC Multipurpose moulding")
				Q86_Frame_PrepGrooveFrameforBrick = Group13_Frame.Questions("Prep/Groove Frame for Brick")
				' Same display name as Q83 above. Q87 is cached later through CurrentFloatValue,
				' while Q83 gets no cached answer in this method.
				Q87_Frame_CustomExteriorJambExtensionDepthFreeNumeric = Group13_Frame.Questions("Custom Exterior Jamb Extension Depth")
				Q88_Frame_CustomJambOverallWidthFreeNumeric = Group13_Frame.Questions("Custom Jamb Overall Width")
				Q90_Frame_InteriorPostMaterial = Group13_Frame.Questions("Interior Post Material")
				Q91_Frame_Weatherstrip = Group13_Frame.Questions("Weatherstrip")
				Q92_Frame_SillType = Group13_Frame.Questions("Sill Type")
				Q93_Frame_ThermalBreakColor = Group13_Frame.Questions("Thermal Break Color")
				Q94_Frame_BrickmouldorNailFin = Group13_Frame.Questions("Brickmould or Nail Fin")
				Q96_Frame_PrepFrameforStormDoor = Group13_Frame.Questions("Prep Frame for Storm Door")
				Q97_Frame_InteriorFrameMaterial = Group13_Frame.Questions("Interior Frame Material")
				Q98_Frame_BrickmouldorNailFin = Group13_Frame.Questions("Brickmould or Nail Fin")
				Q99_Frame_BrickmouldInstallation = Group13_Frame.Questions("Brickmould Installation")
				Q100_Frame_WoodExtensionType = Group13_Frame.Questions("Wood Extension Type")
				Q102_Frame_PrepBrickmouldforStormDoor = Group13_Frame.Questions("Prep Brickmould for Storm Door")
				Q105_Frame_Prepforbrickdimension = Group13_Frame.Questions("Prep for brick dimension")
				Q106_Frame_BaseJambDepthFreeNumeric = Group13_Frame.Questions("Base Jamb Depth")
				Q107_Frame_SillFinish = Group13_Frame.Questions("Sill Finish")
				Q108_Frame_SillHornLength = Group13_Frame.Questions("Sill Horn Length")
				Q109_Frame_SillwHornLengthtiptotip = Group13_Frame.Questions("Sill w/Horn Length (tip to tip)")
				Q110_Frame_SillDepth = Group13_Frame.Questions("Sill Depth")
				Q111_Frame_HandicappedSillDepth = Group13_Frame.Questions("Handicapped Sill Depth")
				Q112_Frame_SillExtendedtositbrickmould = Group13_Frame.Questions("Sill Extended to sit brickmould")
				Q113_Frame_SillExtendedtositbrickmould = Group13_Frame.Questions("Sill Extended to sit brickmould")
				Q114_Frame_SillExtension = Group13_Frame.Questions("Sill Extension")
				Q115_Frame_SillExtension = Group13_Frame.Questions("Sill Extension")
				Q116_Frame_SillExtensionLength = Group13_Frame.Questions("Sill Extension Length")
				Q117_Frame_SillExtensionLength = Group13_Frame.Questions("Sill Extension Length")
				Q118_Frame_CustomSillExtensionLength = Group13_Frame.Questions("Custom Sill Extension Length")
				Q119_Frame_JambWidthFreeNumeric = Group13_Frame.Questions("Jamb Width")
				Q120_Frame_SillDepth = Group13_Frame.Questions("Sill Depth")
				Q121_Frame_BaseSillDepth = Group13_Frame.Questions("Base Sill Depth")
				Q253_Frame_WeatherstripColor = Group13_Frame.Questions("Weatherstrip Color")
				Q255_Frame_BrickmouldSize = Group13_Frame.Questions("Brickmould Size")
				Q265_Frame_CompleteDoor = Group13_Frame.Questions("Complete Door")
				Q296_Frame_LumaFrameVintage = Group13_Frame.Questions("Luma Frame Vintage")
				Q312_Frame_LumaExtensionMaterial = Group13_Frame.Questions("Luma Extension Material")
				Q313_Frame_LumaFrameVintage = Group13_Frame.Questions("Luma Frame Vintage")
				' The doubled quotes are Visual Basic escapes, so the name looked up is Interior
				' PVC "J" Trim 3/4" with literal quote characters. The parent lookup for Q314
				' spells it the same way and has to stay in step with this one.
				Q314_Frame_InteriorPVCJTrim34 = Group13_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
				Q315_Frame_AnodizedSillExtension = Group13_Frame.Questions("Anodized Sill Extension")
				Q316_Frame_BrickmouldInstallation = Group13_Frame.Questions("Brickmould Installation")
				Q317_Frame_LumaExteriorFrameExtension = Group13_Frame.Questions("Luma Exterior Frame Extension")
				Q320_Frame_AnodizedSillExtension = Group13_Frame.Questions("Anodized Sill Extension")
				Q321_Frame_SillProtector = Group13_Frame.Questions("Sill Protector")
				Q351_Frame_LumaExtensionMaterial = Group13_Frame.Questions("Luma Extension Material")
				Q359_Frame_PrepTopliteforBrickmould = Group13_Frame.Questions("Prep Toplite for Brickmould")
				Q360_Frame_PrepTopliteforBrickmould = Group13_Frame.Questions("Prep Toplite for Brickmould")
				Q361_Frame_PrepforBMBottom = Group13_Frame.Questions("Prep for BM (Bottom)")
				Q362_Frame_PrepforBMLeft = Group13_Frame.Questions("Prep for BM (Left)")
				Q363_Frame_PrepforBMRight = Group13_Frame.Questions("Prep for BM (Right)")
				Q364_Frame_PrepforBMTop = Group13_Frame.Questions("Prep for BM (Top)")
				Q385_Frame_InteriorPostMaterial = Group13_Frame.Questions("Interior Post Material")
				Q417_Frame_VerticalComponentNeeded = Group13_Frame.Questions("Vertical Component Needed")
				Q418_Frame_HorizontalComponentNeeded = Group13_Frame.Questions("Horizontal Component Needed")
				Q419_Frame_PolyflexStrip = Group13_Frame.Questions("Polyflex Strip")
				Q429_Frame_BrickmouldWidthtiptotip = Group13_Frame.Questions("Brickmould Width (tip to tip)")
				Q430_Frame_BrickmouldHeighttiptotip = Group13_Frame.Questions("Brickmould Height (tip to tip)")
				Q431_Frame_BrickmouldWidthtiptotipFreeNumeric = Group13_Frame.Questions("Brickmould Width (tip to tip)")
			End If
			' Second pass: questions the window's own Frame group did not supply are searched for
			' through the parent window. This also covers a window with no Frame group at all;
			' then every field still Nothing gets a parent lookup. Without a parent, fields left
			' Nothing stay Nothing and their answers are not cached below.
			If oWindow.ParentWindow IsNot Nothing Then
				' Passed as the third argument of every FindQuestion call below and reused from
				' call to call. It is not read after this block, so only the question argument
				' affects the method's result.
				Dim foundGroup As WeltaRia.QuestionGroup = Nothing
				' Each guard skips the parent search for a field that already holds a question, so
				' a question from the window's own group always takes precedence over the
				' parent's. The field is passed as the last argument so FindQuestion can set it.
				' The group name is always Frame, matching the own-group pass.
				If Q14_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", foundGroup, Q14_Frame_SillType)
				If Q27_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", foundGroup, Q27_Frame_TransomFrameMaterial)
				If Q31_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", foundGroup, Q31_Frame_ExteriorFrameMaterial)
				' Q68 repeats the Exterior Frame Material search made for Q31 one line earlier.
				' The two guards are independent, so when both fields are Nothing the parent is
				' searched twice for the same name.
				If Q68_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", foundGroup, Q68_Frame_ExteriorFrameMaterial)
				If Q73_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", foundGroup, Q73_Frame_Weatherstrip)
				If Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Width", foundGroup, Q74_Frame_CustomExteriorJambExtensionWidth)
				If Q75_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", foundGroup, Q75_Frame_OtherJambExtensionWidth)
				If Q76_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", foundGroup, Q76_Frame_JambWidth)
				If Q77_Frame_CustomJambOverallWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", foundGroup, Q77_Frame_CustomJambOverallWidth)
				If Q78_Frame_CustomInteriorJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", foundGroup, Q78_Frame_CustomInteriorJambExtensionWidth)
				If Q79_Frame_BaseJambDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", foundGroup, Q79_Frame_BaseJambDepth)
				If Q80_Frame_InteriorJambExtensionApplicationMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", foundGroup, Q80_Frame_InteriorJambExtensionApplicationMethod)
				If Q81_Frame_CustomExteriorJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Width", foundGroup, Q81_Frame_CustomExteriorJambExtensionWidth)
				If Q82_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", foundGroup, Q82_Frame_FrameThickness)
				If Q83_Frame_CustomExteriorJambExtensionDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Depth", foundGroup, Q83_Frame_CustomExteriorJambExtensionDepth)
				If Q84_Frame_WoodExtensionType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Wood Extension Type", foundGroup, Q84_Frame_WoodExtensionType)
				If Q85_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", foundGroup, Q85_Frame_PVCMultipurposemoulding)
				If Q86_Frame_PrepGrooveFrameforBrick Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep/Groove Frame for Brick", foundGroup, Q86_Frame_PrepGrooveFrameforBrick)
				If Q87_Frame_CustomExteriorJambExtensionDepthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Depth", foundGroup, Q87_Frame_CustomExteriorJambExtensionDepthFreeNumeric)
				If Q88_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", foundGroup, Q88_Frame_CustomJambOverallWidthFreeNumeric)
				If Q90_Frame_InteriorPostMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Post Material", foundGroup, Q90_Frame_InteriorPostMaterial)
				If Q91_Frame_Weatherstrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip", foundGroup, Q91_Frame_Weatherstrip)
				If Q92_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", foundGroup, Q92_Frame_SillType)
				If Q93_Frame_ThermalBreakColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Thermal Break Color", foundGroup, Q93_Frame_ThermalBreakColor)
				If Q94_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", foundGroup, Q94_Frame_BrickmouldorNailFin)
				If Q96_Frame_PrepFrameforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Frame for Storm Door", foundGroup, Q96_Frame_PrepFrameforStormDoor)
				If Q97_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", foundGroup, Q97_Frame_InteriorFrameMaterial)
				If Q98_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", foundGroup, Q98_Frame_BrickmouldorNailFin)
				If Q99_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", foundGroup, Q99_Frame_BrickmouldInstallation)
				If Q100_Frame_WoodExtensionType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Wood Extension Type", foundGroup, Q100_Frame_WoodExtensionType)
				If Q102_Frame_PrepBrickmouldforStormDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Brickmould for Storm Door", foundGroup, Q102_Frame_PrepBrickmouldforStormDoor)
				If Q105_Frame_Prepforbrickdimension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for brick dimension", foundGroup, Q105_Frame_Prepforbrickdimension)
				If Q106_Frame_BaseJambDepthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", foundGroup, Q106_Frame_BaseJambDepthFreeNumeric)
				If Q107_Frame_SillFinish Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", foundGroup, Q107_Frame_SillFinish)
				If Q108_Frame_SillHornLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Horn Length", foundGroup, Q108_Frame_SillHornLength)
				If Q109_Frame_SillwHornLengthtiptotip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill w/Horn Length (tip to tip)", foundGroup, Q109_Frame_SillwHornLengthtiptotip)
				If Q110_Frame_SillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", foundGroup, Q110_Frame_SillDepth)
				If Q111_Frame_HandicappedSillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Handicapped Sill Depth", foundGroup, Q111_Frame_HandicappedSillDepth)
				If Q112_Frame_SillExtendedtositbrickmould Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", foundGroup, Q112_Frame_SillExtendedtositbrickmould)
				If Q113_Frame_SillExtendedtositbrickmould Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", foundGroup, Q113_Frame_SillExtendedtositbrickmould)
				If Q114_Frame_SillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", foundGroup, Q114_Frame_SillExtension)
				If Q115_Frame_SillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", foundGroup, Q115_Frame_SillExtension)
				If Q116_Frame_SillExtensionLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension Length", foundGroup, Q116_Frame_SillExtensionLength)
				If Q117_Frame_SillExtensionLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension Length", foundGroup, Q117_Frame_SillExtensionLength)
				If Q118_Frame_CustomSillExtensionLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Sill Extension Length", foundGroup, Q118_Frame_CustomSillExtensionLength)
				If Q119_Frame_JambWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", foundGroup, Q119_Frame_JambWidthFreeNumeric)
				If Q120_Frame_SillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", foundGroup, Q120_Frame_SillDepth)
				If Q121_Frame_BaseSillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Sill Depth", foundGroup, Q121_Frame_BaseSillDepth)
				If Q253_Frame_WeatherstripColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", foundGroup, Q253_Frame_WeatherstripColor)
				If Q255_Frame_BrickmouldSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Size", foundGroup, Q255_Frame_BrickmouldSize)
				If Q265_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", foundGroup, Q265_Frame_CompleteDoor)
				If Q296_Frame_LumaFrameVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", foundGroup, Q296_Frame_LumaFrameVintage)
				If Q312_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", foundGroup, Q312_Frame_LumaExtensionMaterial)
				If Q313_Frame_LumaFrameVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", foundGroup, Q313_Frame_LumaFrameVintage)
				' Uses the same escaped name as the own-group lookup of Q314, so the literal quote
				' characters are part of the search here too.
				If Q314_Frame_InteriorPVCJTrim34 Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", foundGroup, Q314_Frame_InteriorPVCJTrim34)
				If Q315_Frame_AnodizedSillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", foundGroup, Q315_Frame_AnodizedSillExtension)
				If Q316_Frame_BrickmouldInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", foundGroup, Q316_Frame_BrickmouldInstallation)
				If Q317_Frame_LumaExteriorFrameExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", foundGroup, Q317_Frame_LumaExteriorFrameExtension)
				If Q320_Frame_AnodizedSillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", foundGroup, Q320_Frame_AnodizedSillExtension)
				If Q321_Frame_SillProtector Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Protector", foundGroup, Q321_Frame_SillProtector)
				If Q351_Frame_LumaExtensionMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", foundGroup, Q351_Frame_LumaExtensionMaterial)
				If Q359_Frame_PrepTopliteforBrickmould Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Toplite for Brickmould", foundGroup, Q359_Frame_PrepTopliteforBrickmould)
				If Q360_Frame_PrepTopliteforBrickmould Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep Toplite for Brickmould", foundGroup, Q360_Frame_PrepTopliteforBrickmould)
				If Q361_Frame_PrepforBMBottom Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Bottom)", foundGroup, Q361_Frame_PrepforBMBottom)
				If Q362_Frame_PrepforBMLeft Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Left)", foundGroup, Q362_Frame_PrepforBMLeft)
				If Q363_Frame_PrepforBMRight Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Right)", foundGroup, Q363_Frame_PrepforBMRight)
				If Q364_Frame_PrepforBMTop Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Prep for BM (Top)", foundGroup, Q364_Frame_PrepforBMTop)
				If Q385_Frame_InteriorPostMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Post Material", foundGroup, Q385_Frame_InteriorPostMaterial)
				If Q417_Frame_VerticalComponentNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Vertical Component Needed", foundGroup, Q417_Frame_VerticalComponentNeeded)
				If Q418_Frame_HorizontalComponentNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Horizontal Component Needed", foundGroup, Q418_Frame_HorizontalComponentNeeded)
				If Q419_Frame_PolyflexStrip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", foundGroup, Q419_Frame_PolyflexStrip)
				If Q429_Frame_BrickmouldWidthtiptotip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Width (tip to tip)", foundGroup, Q429_Frame_BrickmouldWidthtiptotip)
				If Q430_Frame_BrickmouldHeighttiptotip Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Height (tip to tip)", foundGroup, Q430_Frame_BrickmouldHeighttiptotip)
				' Last parent search. Any field still Nothing after this line means neither the
				' window's Frame group nor the parent's FindQuestion produced that question.
				If Q431_Frame_BrickmouldWidthtiptotipFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Width (tip to tip)", foundGroup, Q431_Frame_BrickmouldWidthtiptotipFreeNumeric)
			End If
			' Third pass: the current answer of each found question is copied into its QV field,
			' so later code reads a plain value instead of the question object. Only a subset of
			' the Q fields gets a cached answer. A field that is Nothing skips its assignment, so
			' its QV field keeps whatever it held before this call rather than being reset.
			If Q27_Frame_TransomFrameMaterial IsNot Nothing Then QV27_Frame_TransomFrameMaterialAnswer = Q27_Frame_TransomFrameMaterial.CurrentAnswerBackendName
			If Q68_Frame_ExteriorFrameMaterial IsNot Nothing Then QV68_Frame_ExteriorFrameMaterialAnswer = Q68_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
			If Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then QV75_Frame_OtherJambExtensionWidthAnswer = Q75_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
			If Q76_Frame_JambWidth IsNot Nothing Then QV76_Frame_JambWidthAnswer = Q76_Frame_JambWidth.CurrentAnswerBackendName
			If Q79_Frame_BaseJambDepth IsNot Nothing Then QV79_Frame_BaseJambDepthAnswer = Q79_Frame_BaseJambDepth.CurrentAnswerBackendName
			If Q81_Frame_CustomExteriorJambExtensionWidth IsNot Nothing Then QV81_Frame_CustomExteriorJambExtensionWidthAnswer = Q81_Frame_CustomExteriorJambExtensionWidth.CurrentAnswerBackendName
			If Q82_Frame_FrameThickness IsNot Nothing Then QV82_Frame_FrameThicknessAnswer = Q82_Frame_FrameThickness.CurrentAnswerBackendName
			If Q85_Frame_PVCMultipurposemoulding IsNot Nothing Then QV85_Frame_PVCMultipurposemouldingAnswer = Q85_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
			If Q86_Frame_PrepGrooveFrameforBrick IsNot Nothing Then QV86_Frame_PrepGrooveFrameforBrickAnswer = Q86_Frame_PrepGrooveFrameforBrick.CurrentAnswerBackendName
			' Free-numeric questions cache CurrentFloatValue instead of a backend answer name.
			' QV87 thus holds the entered number for Custom Exterior Jamb Extension Depth, and no
			' other field in this method caches an answer for that name.
			If Q87_Frame_CustomExteriorJambExtensionDepthFreeNumeric IsNot Nothing Then QV87_Frame_CustomExteriorJambExtensionDepthFloatValue = Q87_Frame_CustomExteriorJambExtensionDepthFreeNumeric.CurrentFloatValue
			If Q88_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then QV88_Frame_CustomJambOverallWidthFloatValue = Q88_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
			If Q91_Frame_Weatherstrip IsNot Nothing Then QV91_Frame_WeatherstripAnswer = Q91_Frame_Weatherstrip.CurrentAnswerBackendName
			If Q92_Frame_SillType IsNot Nothing Then QV92_Frame_SillTypeAnswer = Q92_Frame_SillType.CurrentAnswerBackendName
			If Q96_Frame_PrepFrameforStormDoor IsNot Nothing Then QV96_Frame_PrepFrameforStormDoorAnswer = Q96_Frame_PrepFrameforStormDoor.CurrentAnswerBackendName
			If Q97_Frame_InteriorFrameMaterial IsNot Nothing Then QV97_Frame_InteriorFrameMaterialAnswer = Q97_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
			If Q98_Frame_BrickmouldorNailFin IsNot Nothing Then QV98_Frame_BrickmouldorNailFinAnswer = Q98_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
			If Q100_Frame_WoodExtensionType IsNot Nothing Then QV100_Frame_WoodExtensionTypeAnswer = Q100_Frame_WoodExtensionType.CurrentAnswerBackendName
			' Base Jamb Depth is cached in two forms. QV79 holds the backend name read through Q79
			' a few lines up, and QV106 holds the float read here; both come from questions looked
			' up by the same display name.
			If Q106_Frame_BaseJambDepthFreeNumeric IsNot Nothing Then QV106_Frame_BaseJambDepthFloatValue = Q106_Frame_BaseJambDepthFreeNumeric.CurrentFloatValue
			If Q107_Frame_SillFinish IsNot Nothing Then QV107_Frame_SillFinishAnswer = Q107_Frame_SillFinish.CurrentAnswerBackendName
			If Q108_Frame_SillHornLength IsNot Nothing Then QV108_Frame_SillHornLengthAnswer = Q108_Frame_SillHornLength.CurrentAnswerBackendName
			' Of the two Sill Extended to sit brickmould fields only Q113 feeds a cached answer,
			' just as only Q115 does for Sill Extension and only Q117 for Sill Extension Length.
			If Q113_Frame_SillExtendedtositbrickmould IsNot Nothing Then QV113_Frame_SillExtendedtositbrickmouldAnswer = Q113_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
			If Q115_Frame_SillExtension IsNot Nothing Then QV115_Frame_SillExtensionAnswer = Q115_Frame_SillExtension.CurrentAnswerBackendName
			If Q117_Frame_SillExtensionLength IsNot Nothing Then QV117_Frame_SillExtensionLengthAnswer = Q117_Frame_SillExtensionLength.CurrentAnswerBackendName
			' Jamb Width likewise has QV76 as the backend answer name and QV119 as the numeric
			' value.
			If Q119_Frame_JambWidthFreeNumeric IsNot Nothing Then QV119_Frame_JambWidthFloatValue = Q119_Frame_JambWidthFreeNumeric.CurrentFloatValue
			If Q120_Frame_SillDepth IsNot Nothing Then QV120_Frame_SillDepthAnswer = Q120_Frame_SillDepth.CurrentAnswerBackendName
			If Q265_Frame_CompleteDoor IsNot Nothing Then QV265_Frame_CompleteDoorAnswer = Q265_Frame_CompleteDoor.CurrentAnswerBackendName
			' For Luma Frame Vintage only Q313 is cached. Q296, which holds a question looked up
			' by the same name, is resolved but read nowhere in this method.
			If Q313_Frame_LumaFrameVintage IsNot Nothing Then QV313_Frame_LumaFrameVintageAnswer = Q313_Frame_LumaFrameVintage.CurrentAnswerBackendName
			If Q316_Frame_BrickmouldInstallation IsNot Nothing Then QV316_Frame_BrickmouldInstallationAnswer = Q316_Frame_BrickmouldInstallation.CurrentAnswerBackendName
			If Q317_Frame_LumaExteriorFrameExtension IsNot Nothing Then QV317_Frame_LumaExteriorFrameExtensionAnswer = Q317_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
			If Q320_Frame_AnodizedSillExtension IsNot Nothing Then QV320_Frame_AnodizedSillExtensionAnswer = Q320_Frame_AnodizedSillExtension.CurrentAnswerBackendName
			If Q351_Frame_LumaExtensionMaterial IsNot Nothing Then QV351_Frame_LumaExtensionMaterialAnswer = Q351_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
			If Q360_Frame_PrepTopliteforBrickmould IsNot Nothing Then QV360_Frame_PrepTopliteforBrickmouldAnswer = Q360_Frame_PrepTopliteforBrickmould.CurrentAnswerBackendName
			If Q385_Frame_InteriorPostMaterial IsNot Nothing Then QV385_Frame_InteriorPostMaterialAnswer = Q385_Frame_InteriorPostMaterial.CurrentAnswerBackendName
			' The final cached value is the numeric tip-to-tip brickmould width. Q429 and Q430 are
			' resolved above but get no cached value here, so code that needs them reads the
			' question objects.
			If Q431_Frame_BrickmouldWidthtiptotipFreeNumeric IsNot Nothing Then QV431_Frame_BrickmouldWidthtiptotipFloatValue = Q431_Frame_BrickmouldWidthtiptotipFreeNumeric.CurrentFloatValue
        End Sub
		#End Region ' Non-conditional

#End Region

    End Class
End Class
