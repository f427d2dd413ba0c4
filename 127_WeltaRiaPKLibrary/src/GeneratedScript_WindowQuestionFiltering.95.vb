' Binds the window's "Color / Finish" questions into fields of WindowInfo_WNF and caches the
' current backend answer name for some of them. InitQuestions8 works in three stages in a fixed
' order. First it reads each question by name from this window's own group. Then, for any field
' still Nothing, it asks the parent window for a question with the same group and name. Last, it
' copies CurrentAnswerBackendName from selected questions into the matching QV fields. The Q and
' QV fields belong to the enclosing class, so a value from an earlier call stays wherever a stage
' skips an assignment.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Imports WeltaRia
Imports WeltaRia.PKLibrary.VBFunctions
Imports WeltaRia.UnitSystem
Imports ZALDETIA.PK10.D591
Imports ZALDETIA.PK3.D591
Imports WeltaRia.TableAccessDescription
Imports WeltaRia.DBEngine
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    Partial Private Class WindowInfo_WNF
        '**********************************************************************

        '***********************************************************
        '             Questions Initialization Function
        '***********************************************************
        <JitInPKCaching()> _
        Private Sub InitQuestions8()
            ' With no window there is nothing to read, so the method returns before touching any
            ' field. Every question and answer field set below keeps whatever it held before the
            ' call.
            If oWindow Is Nothing Then Exit Sub
            '**********************************************************************
            Group161_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            '**********************************************************************
            If Group161_ColorFinish IsNot Nothing Then
                ' These lookups run only when the group exists. When it is missing, no field in
                ' this block is reassigned, so the parent-window stage below sees the values left
                ' by earlier calls. Q162 and the next field both look up the name "Color".
                Q162_ColorFinish_Color = Group161_ColorFinish.Questions.Item("Color")
                ' Q164 uses the same "Color" key as Q162. Only Q164 has its answer copied at the
                ' end, into QV164, so QV164 depends on which of the two fields reads which name.
                Q164_ColorFinish_Color = Group161_ColorFinish.Questions.Item("Color")
                ' "Staining mode" is read by this field alone, and its answer is cached into QV190
                ' in the last stage.
                Q190_ColorFinish_Stainingmode = Group161_ColorFinish.Questions.Item("Staining mode")
                ' "Stain Color" is bound here and can also come from the parent window, but this
                ' method caches no answer for it.
                Q191_ColorFinish_StainColor = Group161_ColorFinish.Questions.Item("Stain Color")
                ' The answer of this question is cached into QV246. The interior counterpart two
                ' lines below is cached into QV248.
                Q246_ColorFinish_ExteriorPaintColor = Group161_ColorFinish.Questions.Item("Exterior Paint Color")
                ' "Exterior Post Color" is also looked up by Q381 further down. In the answer
                ' stage, only Q381 is read.
                Q247_ColorFinish_ExteriorPostColor = Group161_ColorFinish.Questions.Item("Exterior Post Color")
                ' "Interior Post Color" is looked up again by Q383. As with the exterior pair,
                ' only the Q383 field feeds an answer value.
                Q248_ColorFinish_InteriorPaintColor = Group161_ColorFinish.Questions.Item("Interior Paint Color")
                Q249_ColorFinish_InteriorPostColor = Group161_ColorFinish.Questions.Item("Interior Post Color")
                ' This name is looked up again by Q393. The answer stage reads Q393, not this
                ' field.
                Q250_ColorFinish_ExteriorGlassMouldingPaintColors = Group161_ColorFinish.Questions.Item("Exterior Glass Moulding Paint Colors")
                ' "Brickmould Paint Colors" also binds Q396, and QV396 is filled from that later
                ' field.
                Q251_ColorFinish_BrickmouldPaintColors = Group161_ColorFinish.Questions.Item("Brickmould Paint Colors")
                ' "Paint" is looked up here and again for Q325 four lines down. QV325 is filled
                ' from Q325. "Paint Color" is a separate key, used by Q331.
                Q252_ColorFinish_Paint = Group161_ColorFinish.Questions.Item("Paint")
                Q256_ColorFinish_FrameOptionsColor = Group161_ColorFinish.Questions.Item("Frame Options Color")
                Q325_ColorFinish_Paint = Group161_ColorFinish.Questions.Item("Paint")
                Q326_ColorFinish_PaintMortiseHandle = Group161_ColorFinish.Questions.Item("Paint Mortise Handle")
                ' "Exterior Color" and "Interior Color" on the next line each feed their own
                ' answer field, QV329 and QV330.
                Q329_ColorFinish_ExteriorColor = Group161_ColorFinish.Questions.Item("Exterior Color")
                Q330_ColorFinish_InteriorColor = Group161_ColorFinish.Questions.Item("Interior Color")
                Q331_ColorFinish_PaintColor = Group161_ColorFinish.Questions.Item("Paint Color")
                Q332_ColorFinish_PaintBellevueMobileSashExterior = Group161_ColorFinish.Questions.Item("Paint Bellevue Mobile Sash Exterior")
                Q333_ColorFinish_InteriorHandleColor = Group161_ColorFinish.Questions.Item("Interior Handle Color")
                Q334_ColorFinish_ExteriorPanelsInteriorHandleColor = Group161_ColorFinish.Questions.Item("Exterior Panels Interior Handle Color")
                Q336_ColorFinish_GlazingVinylColor = Group161_ColorFinish.Questions.Item("Glazing Vinyl Color")
                Q350_ColorFinish_SecurityBarColor = Group161_ColorFinish.Questions.Item("Security Bar Color")
                ' This unprefixed "Color Match Description" is a different key from the
                ' Exterior/Interior match description names that follow, so each is looked up on
                ' its own.
                Q365_ColorFinish_ColorMatchDescription = Group161_ColorFinish.Questions.Item("Color Match Description")
                ' "Exterior Kick Panel Color" is looked up here and again for Q368 two lines down.
                ' QV368 is taken from Q368.
                Q366_ColorFinish_ExteriorKickPanelColor = Group161_ColorFinish.Questions.Item("Exterior Kick Panel Color")
                Q367_ColorFinish_ExteriorColorMatchDescription = Group161_ColorFinish.Questions.Item("Exterior Color Match Description")
                Q368_ColorFinish_ExteriorKickPanelColor = Group161_ColorFinish.Questions.Item("Exterior Kick Panel Color")
                Q369_ColorFinish_ExteriorKickPanelColorMatchDescription = Group161_ColorFinish.Questions.Item("Exterior Kick Panel Color Match Description")
                ' "Interior Kick Panel Color" also binds Q372 two lines below, and only Q372 feeds
                ' an answer value.
                Q370_ColorFinish_InteriorKickPanelColor = Group161_ColorFinish.Questions.Item("Interior Kick Panel Color")
                Q371_ColorFinish_InteriorColorMatchDescription = Group161_ColorFinish.Questions.Item("Interior Color Match Description")
                Q372_ColorFinish_InteriorKickPanelColor = Group161_ColorFinish.Questions.Item("Interior Kick Panel Color")
                Q373_ColorFinish_InteriorKickPanelColorMatchDescription = Group161_ColorFinish.Questions.Item("Interior Kick Panel Color Match Description")
                ' The interior and exterior frame paint color questions each have one field, and
                ' both are cached, into QV374 and QV376.
                Q374_ColorFinish_InteriorFramePaintColors = Group161_ColorFinish.Questions.Item("Interior Frame Paint Colors")
                Q375_ColorFinish_InteriorFrameColorMatchDescription = Group161_ColorFinish.Questions.Item("Interior Frame Color Match Description")
                Q376_ColorFinish_ExteriorFramePaintColors = Group161_ColorFinish.Questions.Item("Exterior Frame Paint Colors")
                ' "Exterior Frame Stopper Color" is looked up again for Q380 three lines down.
                ' That later field is the one copied into QV380.
                Q377_ColorFinish_ExteriorFrameStopperColor = Group161_ColorFinish.Questions.Item("Exterior Frame Stopper Color")
                Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription = Group161_ColorFinish.Questions.Item("Exterior Frame Stopper Color Match Description")
                Q379_ColorFinish_ExteriorFrameColorMatchDescription = Group161_ColorFinish.Questions.Item("Exterior Frame Color Match Description")
                Q380_ColorFinish_ExteriorFrameStopperColor = Group161_ColorFinish.Questions.Item("Exterior Frame Stopper Color")
                ' Q381 repeats the "Exterior Post Color" lookup of Q247. Its answer is the one
                ' stored in QV381.
                Q381_ColorFinish_ExteriorPostColor = Group161_ColorFinish.Questions.Item("Exterior Post Color")
                Q382_ColorFinish_ExteriorPostColorMatchDescription = Group161_ColorFinish.Questions.Item("Exterior Post Color Match Description")
                ' Q383 repeats the "Interior Post Color" lookup of Q249 and supplies QV383.
                Q383_ColorFinish_InteriorPostColor = Group161_ColorFinish.Questions.Item("Interior Post Color")
                Q384_ColorFinish_InteriorPostColorMatchDescription = Group161_ColorFinish.Questions.Item("Interior Post Color Match Description")
                ' "Exterior Slab Standard Color" is looked up for both Q386 and Q387. Only Q387 is
                ' read in the answer stage.
                Q386_ColorFinish_ExteriorSlabStandardColor = Group161_ColorFinish.Questions.Item("Exterior Slab Standard Color")
                Q387_ColorFinish_ExteriorSlabStandardColor = Group161_ColorFinish.Questions.Item("Exterior Slab Standard Color")
                Q388_ColorFinish_ExteriorSlabColorMatchDescription = Group161_ColorFinish.Questions.Item("Exterior Slab Color Match Description")
                ' "Interior Slab Color" has a single field, and its answer goes into QV389.
                Q389_ColorFinish_InteriorSlabColor = Group161_ColorFinish.Questions.Item("Interior Slab Color")
                Q390_ColorFinish_InteriorSlabColorMatchDescription = Group161_ColorFinish.Questions.Item("Interior Slab Color Match Description")
                ' The interior glass moulding paint colors question has one field, cached into
                ' QV391. The exterior name is shared by Q250 and Q393.
                Q391_ColorFinish_InteriorGlassMouldingPaintColors = Group161_ColorFinish.Questions.Item("Interior Glass Moulding Paint Colors")
                Q392_ColorFinish_InteriorGlassMouldingColorMatchDescription = Group161_ColorFinish.Questions.Item("Interior Glass Moulding Color Match Description")
                Q393_ColorFinish_ExteriorGlassMouldingPaintColors = Group161_ColorFinish.Questions.Item("Exterior Glass Moulding Paint Colors")
                Q394_ColorFinish_ExteriorGlassMouldingColorMatchDescription = Group161_ColorFinish.Questions.Item("Exterior Glass Moulding Color Match Description")
                ' "Screen Color" binds Q395 here and Q398 three lines down. QV398 comes from Q398.
                Q395_ColorFinish_ScreenColor = Group161_ColorFinish.Questions.Item("Screen Color")
                Q396_ColorFinish_BrickmouldPaintColors = Group161_ColorFinish.Questions.Item("Brickmould Paint Colors")
                Q397_ColorFinish_BrickmouldColorDescription = Group161_ColorFinish.Questions.Item("Brickmould Color Description")
                Q398_ColorFinish_ScreenColor = Group161_ColorFinish.Questions.Item("Screen Color")
                Q399_ColorFinish_ScreenColorDescription = Group161_ColorFinish.Questions.Item("Screen Color Description")
                ' "Stain" binds Q400 here and Q402 two lines down. The answer stage reads only
                ' Q402.
                Q400_ColorFinish_Stain = Group161_ColorFinish.Questions.Item("Stain")
                ' "Staining Kit Quantity" is bound but has no cached answer in this method.
                Q401_ColorFinish_StainingKitQuantity = Group161_ColorFinish.Questions.Item("Staining Kit Quantity")
                Q402_ColorFinish_Stain = Group161_ColorFinish.Questions.Item("Stain")
                Q403_ColorFinish_FactoryStainColor = Group161_ColorFinish.Questions.Item("Factory Stain Color")
                Q404_ColorFinish_InteriorStainColor = Group161_ColorFinish.Questions.Item("Interior Stain Color")
                Q405_ColorFinish_ExteriorStainColor = Group161_ColorFinish.Questions.Item("Exterior Stain Color")
                ' "Exterior Fiberglass Slab Painting" binds Q406 and again Q408 two lines down.
                ' QV408 is filled from Q408.
                Q406_ColorFinish_ExteriorFiberglassSlabPainting = Group161_ColorFinish.Questions.Item("Exterior Fiberglass Slab Painting")
                ' "Exterior Glass Moulding Painting" binds Q407 here and Q412 later. Only Q412
                ' feeds QV412.
                Q407_ColorFinish_ExteriorGlassMouldingPainting = Group161_ColorFinish.Questions.Item("Exterior Glass Moulding Painting")
                Q408_ColorFinish_ExteriorFiberglassSlabPainting = Group161_ColorFinish.Questions.Item("Exterior Fiberglass Slab Painting")
                ' "Interior Fiberglass Slab Painting" binds Q409 and Q411. Only Q411 supplies an
                ' answer value.
                Q409_ColorFinish_InteriorFiberglassSlabPainting = Group161_ColorFinish.Questions.Item("Interior Fiberglass Slab Painting")
                Q410_ColorFinish_InteriorGlassMouldingPainting = Group161_ColorFinish.Questions.Item("Interior Glass Moulding Painting")
                Q411_ColorFinish_InteriorFiberglassSlabPainting = Group161_ColorFinish.Questions.Item("Interior Fiberglass Slab Painting")
                Q412_ColorFinish_ExteriorGlassMouldingPainting = Group161_ColorFinish.Questions.Item("Exterior Glass Moulding Painting")
                ' Q413 repeats the "Interior Glass Moulding Painting" lookup of Q410 and is the
                ' field read into QV413. This is the last own-group lookup.
                Q413_ColorFinish_InteriorGlassMouldingPainting = Group161_ColorFinish.Questions.Item("Interior Glass Moulding Painting")
            End If
            '**********************************************************************
            If oWindow.ParentWindow IsNot Nothing Then
                ' The parent stage runs whenever a parent exists, even if the own-group lookups
                ' succeeded. Each call below is guarded by Is Nothing, so a question already bound
                ' from this window is never replaced by the parent's. The single local g is handed
                ' to every FindQuestion call and is not read again in this method.
                Dim g As QuestionGroup = Nothing
                ' Suppose Q162 is still Nothing after the first stage, because this window had no
                ' "Color / Finish" group or the group gave Nothing for "Color". Then the parent is
                ' searched for group "Color / Finish" and name "Color", and Q162 is passed so the
                ' call can fill it. If Q162 is already set, the call is skipped.
                If Q162_ColorFinish_Color Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Color", g, Q162_ColorFinish_Color)
                ' Q164 is searched with the same group and name as Q162 but in a separate guarded
                ' call. If both were missing locally, both are given to the parent lookup.
                If Q164_ColorFinish_Color Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Color", g, Q164_ColorFinish_Color)
                If Q190_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", g, Q190_ColorFinish_Stainingmode)
                If Q191_ColorFinish_StainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain Color", g, Q191_ColorFinish_StainColor)
                If Q246_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", g, Q246_ColorFinish_ExteriorPaintColor)
                If Q247_ColorFinish_ExteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Post Color", g, Q247_ColorFinish_ExteriorPostColor)
                If Q248_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", g, Q248_ColorFinish_InteriorPaintColor)
                If Q249_ColorFinish_InteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Post Color", g, Q249_ColorFinish_InteriorPostColor)
                If Q250_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Paint Colors", g, Q250_ColorFinish_ExteriorGlassMouldingPaintColors)
                If Q251_ColorFinish_BrickmouldPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Brickmould Paint Colors", g, Q251_ColorFinish_BrickmouldPaintColors)
                ' The two "Paint" fields, Q252 here and Q325 two lines down, each fall back to the
                ' parent under the same name.
                If Q252_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", g, Q252_ColorFinish_Paint)
                If Q256_ColorFinish_FrameOptionsColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", g, Q256_ColorFinish_FrameOptionsColor)
                ' Q325 must be bound by this point for QV325 to be filled later. A miss in both
                ' windows leaves QV325 unchanged.
                If Q325_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", g, Q325_ColorFinish_Paint)
                If Q326_ColorFinish_PaintMortiseHandle Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", g, Q326_ColorFinish_PaintMortiseHandle)
                If Q329_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", g, Q329_ColorFinish_ExteriorColor)
                If Q330_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", g, Q330_ColorFinish_InteriorColor)
                If Q331_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", g, Q331_ColorFinish_PaintColor)
                If Q332_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", g, Q332_ColorFinish_PaintBellevueMobileSashExterior)
                If Q333_ColorFinish_InteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Handle Color", g, Q333_ColorFinish_InteriorHandleColor)
                If Q334_ColorFinish_ExteriorPanelsInteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Panels Interior Handle Color", g, Q334_ColorFinish_ExteriorPanelsInteriorHandleColor)
                If Q336_ColorFinish_GlazingVinylColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Glazing Vinyl Color", g, Q336_ColorFinish_GlazingVinylColor)
                If Q350_ColorFinish_SecurityBarColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Security Bar Color", g, Q350_ColorFinish_SecurityBarColor)
                If Q365_ColorFinish_ColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Color Match Description", g, Q365_ColorFinish_ColorMatchDescription)
                If Q366_ColorFinish_ExteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Kick Panel Color", g, Q366_ColorFinish_ExteriorKickPanelColor)
                If Q367_ColorFinish_ExteriorColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color Match Description", g, Q367_ColorFinish_ExteriorColorMatchDescription)
                If Q368_ColorFinish_ExteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Kick Panel Color", g, Q368_ColorFinish_ExteriorKickPanelColor)
                If Q369_ColorFinish_ExteriorKickPanelColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Kick Panel Color Match Description", g, Q369_ColorFinish_ExteriorKickPanelColorMatchDescription)
                If Q370_ColorFinish_InteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Kick Panel Color", g, Q370_ColorFinish_InteriorKickPanelColor)
                If Q371_ColorFinish_InteriorColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color Match Description", g, Q371_ColorFinish_InteriorColorMatchDescription)
                If Q372_ColorFinish_InteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Kick Panel Color", g, Q372_ColorFinish_InteriorKickPanelColor)
                If Q373_ColorFinish_InteriorKickPanelColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Kick Panel Color Match Description", g, Q373_ColorFinish_InteriorKickPanelColorMatchDescription)
                If Q374_ColorFinish_InteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Paint Colors", g, Q374_ColorFinish_InteriorFramePaintColors)
                If Q375_ColorFinish_InteriorFrameColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Color Match Description", g, Q375_ColorFinish_InteriorFrameColorMatchDescription)
                If Q376_ColorFinish_ExteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", g, Q376_ColorFinish_ExteriorFramePaintColors)
                If Q377_ColorFinish_ExteriorFrameStopperColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", g, Q377_ColorFinish_ExteriorFrameStopperColor)
                If Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color Match Description", g, Q378_ColorFinish_ExteriorFrameStopperColorMatchDescription)
                If Q379_ColorFinish_ExteriorFrameColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Color Match Description", g, Q379_ColorFinish_ExteriorFrameColorMatchDescription)
                If Q380_ColorFinish_ExteriorFrameStopperColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", g, Q380_ColorFinish_ExteriorFrameStopperColor)
                ' Q381 uses the same parent search as Q247 above. Only Q381 matters for the answer
                ' stage.
                If Q381_ColorFinish_ExteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Post Color", g, Q381_ColorFinish_ExteriorPostColor)
                If Q382_ColorFinish_ExteriorPostColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Post Color Match Description", g, Q382_ColorFinish_ExteriorPostColorMatchDescription)
                If Q383_ColorFinish_InteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Post Color", g, Q383_ColorFinish_InteriorPostColor)
                If Q384_ColorFinish_InteriorPostColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Post Color Match Description", g, Q384_ColorFinish_InteriorPostColorMatchDescription)
                If Q386_ColorFinish_ExteriorSlabStandardColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Standard Color", g, Q386_ColorFinish_ExteriorSlabStandardColor)
                ' Q387 has the same fallback key as Q386 on the previous line. QV387 depends on
                ' this field.
                If Q387_ColorFinish_ExteriorSlabStandardColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Standard Color", g, Q387_ColorFinish_ExteriorSlabStandardColor)
                If Q388_ColorFinish_ExteriorSlabColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Color Match Description", g, Q388_ColorFinish_ExteriorSlabColorMatchDescription)
                If Q389_ColorFinish_InteriorSlabColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Slab Color", g, Q389_ColorFinish_InteriorSlabColor)
                If Q390_ColorFinish_InteriorSlabColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Slab Color Match Description", g, Q390_ColorFinish_InteriorSlabColorMatchDescription)
                If Q391_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Paint Colors", g, Q391_ColorFinish_InteriorGlassMouldingPaintColors)
                If Q392_ColorFinish_InteriorGlassMouldingColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Color Match Description", g, Q392_ColorFinish_InteriorGlassMouldingColorMatchDescription)
                If Q393_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Paint Colors", g, Q393_ColorFinish_ExteriorGlassMouldingPaintColors)
                If Q394_ColorFinish_ExteriorGlassMouldingColorMatchDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Color Match Description", g, Q394_ColorFinish_ExteriorGlassMouldingColorMatchDescription)
                If Q395_ColorFinish_ScreenColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", g, Q395_ColorFinish_ScreenColor)
                If Q396_ColorFinish_BrickmouldPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Brickmould Paint Colors", g, Q396_ColorFinish_BrickmouldPaintColors)
                If Q397_ColorFinish_BrickmouldColorDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Brickmould Color Description", g, Q397_ColorFinish_BrickmouldColorDescription)
                ' Q398 repeats the "Screen Color" parent search of Q395. Only Q398 supplies QV398.
                If Q398_ColorFinish_ScreenColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", g, Q398_ColorFinish_ScreenColor)
                If Q399_ColorFinish_ScreenColorDescription Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color Description", g, Q399_ColorFinish_ScreenColorDescription)
                If Q400_ColorFinish_Stain Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", g, Q400_ColorFinish_Stain)
                If Q401_ColorFinish_StainingKitQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining Kit Quantity", g, Q401_ColorFinish_StainingKitQuantity)
                ' Q402 falls back under "Stain" exactly like Q400. The answer stage reads this
                ' field.
                If Q402_ColorFinish_Stain Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", g, Q402_ColorFinish_Stain)
                If Q403_ColorFinish_FactoryStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Factory Stain Color", g, Q403_ColorFinish_FactoryStainColor)
                If Q404_ColorFinish_InteriorStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Stain Color", g, Q404_ColorFinish_InteriorStainColor)
                If Q405_ColorFinish_ExteriorStainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Stain Color", g, Q405_ColorFinish_ExteriorStainColor)
                If Q406_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Fiberglass Slab Painting", g, Q406_ColorFinish_ExteriorFiberglassSlabPainting)
                If Q407_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Painting", g, Q407_ColorFinish_ExteriorGlassMouldingPainting)
                If Q408_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Fiberglass Slab Painting", g, Q408_ColorFinish_ExteriorFiberglassSlabPainting)
                If Q409_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", g, Q409_ColorFinish_InteriorFiberglassSlabPainting)
                If Q410_ColorFinish_InteriorGlassMouldingPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Painting", g, Q410_ColorFinish_InteriorGlassMouldingPainting)
                If Q411_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", g, Q411_ColorFinish_InteriorFiberglassSlabPainting)
                If Q412_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Painting", g, Q412_ColorFinish_ExteriorGlassMouldingPainting)
                ' After this line, a field still Nothing means neither this window nor its parent
                ' supplied that question. The answer stage below skips such fields rather than
                ' failing.
                If Q413_ColorFinish_InteriorGlassMouldingPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Painting", g, Q413_ColorFinish_InteriorGlassMouldingPainting)
            End If
            '**********************************************************************
            If Q164_ColorFinish_Color IsNot Nothing Then
                ' The answer stage must come after both lookup stages so that a question taken
                ' from the parent window also gives its answer here. QV164 holds what
                ' CurrentAnswerBackendName returned at this point, and nothing in this method
                ' refreshes it later. When Q164 is Nothing, QV164 is not cleared and keeps its
                ' earlier value.
                QV164_ColorFinish_ColorAnswer = Q164_ColorFinish_Color.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q190_ColorFinish_Stainingmode IsNot Nothing Then
                ' "Staining mode" has one field, so QV190 always reflects that one lookup. It is
                ' assigned only when the question was found in either window.
                QV190_ColorFinish_StainingmodeAnswer = Q190_ColorFinish_Stainingmode.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q246_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                ' QV246 is updated only when the exterior paint color question was bound.
                ' Otherwise it keeps its previous value.
                QV246_ColorFinish_ExteriorPaintColorAnswer = Q246_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q248_ColorFinish_InteriorPaintColor IsNot Nothing Then
                ' The interior paint color answer is cached the same way, independently of the
                ' exterior one. One can be refreshed while the other keeps a stale value.
                QV248_ColorFinish_InteriorPaintColorAnswer = Q248_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q325_ColorFinish_Paint IsNot Nothing Then
                ' QV325 is taken from Q325, not Q252, although both fields were looked up under
                ' "Paint".
                QV325_ColorFinish_PaintAnswer = Q325_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                ' The exterior and interior color answers are read independently. Each touches
                ' only its own QV field, so their order does not matter.
                QV329_ColorFinish_ExteriorColorAnswer = Q329_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q330_ColorFinish_InteriorColor IsNot Nothing Then
                QV330_ColorFinish_InteriorColorAnswer = Q330_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q331_ColorFinish_PaintColor IsNot Nothing Then
                ' QV331 comes from the "Paint Color" key, which is distinct from "Paint".
                QV331_ColorFinish_PaintColorAnswer = Q331_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q368_ColorFinish_ExteriorKickPanelColor IsNot Nothing Then
                ' QV368 is filled from Q368, the second field bound to "Exterior Kick Panel
                ' Color". Q366 is not read here.
                QV368_ColorFinish_ExteriorKickPanelColorAnswer = Q368_ColorFinish_ExteriorKickPanelColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q372_ColorFinish_InteriorKickPanelColor IsNot Nothing Then
                ' QV372 is filled from Q372, the second field bound to "Interior Kick Panel
                ' Color".
                QV372_ColorFinish_InteriorKickPanelColorAnswer = Q372_ColorFinish_InteriorKickPanelColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q374_ColorFinish_InteriorFramePaintColors IsNot Nothing Then
                ' The frame paint color answers, interior here and exterior next, come from
                ' single-field lookups with no second field sharing their names.
                QV374_ColorFinish_InteriorFramePaintColorsAnswer = Q374_ColorFinish_InteriorFramePaintColors.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                QV376_ColorFinish_ExteriorFramePaintColorsAnswer = Q376_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q380_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
                ' QV380 reads Q380, the second field bound to "Exterior Frame Stopper Color", not
                ' Q377.
                QV380_ColorFinish_ExteriorFrameStopperColorAnswer = Q380_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q381_ColorFinish_ExteriorPostColor IsNot Nothing Then
                ' QV381 and QV383 take the post color answers from Q381 and Q383, not from Q247
                ' and Q249, which share their names.
                QV381_ColorFinish_ExteriorPostColorAnswer = Q381_ColorFinish_ExteriorPostColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q383_ColorFinish_InteriorPostColor IsNot Nothing Then
                QV383_ColorFinish_InteriorPostColorAnswer = Q383_ColorFinish_InteriorPostColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q387_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
                ' QV387 reads Q387 rather than Q386, both bound to "Exterior Slab Standard Color".
                QV387_ColorFinish_ExteriorSlabStandardColorAnswer = Q387_ColorFinish_ExteriorSlabStandardColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q389_ColorFinish_InteriorSlabColor IsNot Nothing Then
                ' "Interior Slab Color" has one field, so QV389 has no companion field to
                ' consider.
                QV389_ColorFinish_InteriorSlabColorAnswer = Q389_ColorFinish_InteriorSlabColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q391_ColorFinish_InteriorGlassMouldingPaintColors IsNot Nothing Then
                ' The interior glass moulding paint colors answer comes from its only field. The
                ' exterior one on the next check reads Q393 rather than Q250.
                QV391_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = Q391_ColorFinish_InteriorGlassMouldingPaintColors.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q393_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing Then
                QV393_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = Q393_ColorFinish_ExteriorGlassMouldingPaintColors.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q396_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
                ' QV396 is taken from Q396, the second "Brickmould Paint Colors" field.
                QV396_ColorFinish_BrickmouldPaintColorsAnswer = Q396_ColorFinish_BrickmouldPaintColors.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q398_ColorFinish_ScreenColor IsNot Nothing Then
                ' QV398 comes from Q398, the second field bound to "Screen Color".
                QV398_ColorFinish_ScreenColorAnswer = Q398_ColorFinish_ScreenColor.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q402_ColorFinish_Stain IsNot Nothing Then
                ' QV402 comes from Q402, the second "Stain" field.
                QV402_ColorFinish_StainAnswer = Q402_ColorFinish_Stain.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q408_ColorFinish_ExteriorFiberglassSlabPainting IsNot Nothing Then
                ' QV408 is taken from the second "Exterior Fiberglass Slab Painting" field.
                QV408_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = Q408_ColorFinish_ExteriorFiberglassSlabPainting.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q411_ColorFinish_InteriorFiberglassSlabPainting IsNot Nothing Then
                ' QV411 is taken from the second "Interior Fiberglass Slab Painting" field.
                QV411_ColorFinish_InteriorFiberglassSlabPaintingAnswer = Q411_ColorFinish_InteriorFiberglassSlabPainting.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q412_ColorFinish_ExteriorGlassMouldingPainting IsNot Nothing Then
                ' QV412 reads the second "Exterior Glass Moulding Painting" field, not Q407.
                QV412_ColorFinish_ExteriorGlassMouldingPaintingAnswer = Q412_ColorFinish_ExteriorGlassMouldingPainting.CurrentAnswerBackendName
            End If
            '**********************************************************************
            '**********************************************************************
            If Q413_ColorFinish_InteriorGlassMouldingPainting IsNot Nothing Then
                ' QV413 reads the second "Interior Glass Moulding Painting" field. No QV field is
                ' cleared anywhere in this method, so an answer field whose question was not found
                ' keeps its earlier value.
                QV413_ColorFinish_InteriorGlassMouldingPaintingAnswer = Q413_ColorFinish_InteriorGlassMouldingPainting.CurrentAnswerBackendName
            End If
            '**********************************************************************
        End Sub

    End Class

End Class
