' Binds the questions of two named groups on a pricing window, "Color / Finish" and "Hardware", to
' fields of WindowInfo_PB1, and records each bound question's current backend answer name in a
' matching QV field. InitQuestions5 and InitQuestions6 run the same three phases in a fixed order.
' First they look each question up in the window's own group by exact name, then they ask the
' parent window for any field still Nothing, and last they copy answers only from fields that
' ended up bound. Both read oWindow and write separate sets of fields, so neither depends on the
' other having run. The answer copy must stay last, because it reads the fields the first two
' phases fill.
Imports System.Data.SqlClient
Imports WeltaRia
Imports SCD = System.CodeDom
Imports ZALDETIA.Formula
Imports ZALDETIA.Language


Partial Public Class GeneratedScript_Pricing
Inherits NonCS_Pricing

#Region "PB1 Sub-classes"

Partial Friend Class WindowInfo_PB1

' Code to Initialize this window's questions
<JitInPKCachingAttribute()> _
Private Sub InitQuestions5()
' Without a window there is nothing to look up, so returning here leaves every Q and QV field of
' this group exactly as it was, including values from any earlier run.
If oWindow Is Nothing Then Return

' Group and question names are matched as exact strings, and the same literals appear again in the
' parent fallback below. Renaming a question in the window data means changing both spots, or the
' field falls through to the parent or stays Nothing.
Group41_ColorFinish = oWindow.QuestionGroups("Color / Finish")
' The Nothing test lets a window that lacks this group skip straight to the parent fallback, and
' in that case none of the Q fields below is assigned in this block.
If Not Group41_ColorFinish Is Nothing Then

	' When this window's own group yields the question, the field is no longer Nothing and the
	' parent fallback below is skipped for it, so a local question takes priority over a parent
	' question of the same name.
	Q42_ColorFinish_Paint = Group41_ColorFinish.Questions("Paint")

	Q44_ColorFinish_ExteriorPaintColor = Group41_ColorFinish.Questions("Exterior Paint Color")

	Q45_ColorFinish_ExteriorSlabStandardColor = Group41_ColorFinish.Questions("Exterior Slab Standard Color")

	Q46_ColorFinish_InteriorPaintColor = Group41_ColorFinish.Questions("Interior Paint Color")

	Q47_ColorFinish_InteriorSlabColor = Group41_ColorFinish.Questions("Interior Slab Color")

	Q71_ColorFinish_ExteriorGlassMouldingPaintColors = Group41_ColorFinish.Questions("Exterior Glass Moulding Paint Colors")

	Q72_ColorFinish_InteriorGlassMouldingPaintColors = Group41_ColorFinish.Questions("Interior Glass Moulding Paint Colors")

	Q110_ColorFinish_PaintColor = Group41_ColorFinish.Questions("Paint Color")

	Q111_ColorFinish_ScreenColor = Group41_ColorFinish.Questions("Screen Color")

	Q112_ColorFinish_BrickmouldPaintColors = Group41_ColorFinish.Questions("Brickmould Paint Colors")

	Q113_ColorFinish_ExteriorColor = Group41_ColorFinish.Questions("Exterior Color")

	Q114_ColorFinish_InteriorColor = Group41_ColorFinish.Questions("Interior Color")

	Q115_ColorFinish_ExteriorFramePaintColors = Group41_ColorFinish.Questions("Exterior Frame Paint Colors")

	' Each question is bound by its own line with nothing shared between them. Adding a question
	' means adding a line here, a fallback line below and an answer line at the end, using the
	' same field name in all three.
	Q116_ColorFinish_ExteriorFiberglassSlabPainting = Group41_ColorFinish.Questions("Exterior Fiberglass Slab Painting")

	Q117_ColorFinish_ExteriorGlassMouldingPainting = Group41_ColorFinish.Questions("Exterior Glass Moulding Painting")

	Q118_ColorFinish_InteriorFiberglassSlabPainting = Group41_ColorFinish.Questions("Interior Fiberglass Slab Painting")

	Q119_ColorFinish_InteriorGlassMouldingPainting = Group41_ColorFinish.Questions("Interior Glass Moulding Painting")

	Q121_ColorFinish_ExteriorPostColor = Group41_ColorFinish.Questions("Exterior Post Color")

	Q122_ColorFinish_InteriorPostColor = Group41_ColorFinish.Questions("Interior Post Color")

	Q123_ColorFinish_InteriorFramePaintColors = Group41_ColorFinish.Questions("Interior Frame Paint Colors")

	Q124_ColorFinish_ExteriorFrameStopperColor = Group41_ColorFinish.Questions("Exterior Frame Stopper Color")

	Q135_ColorFinish_Stain = Group41_ColorFinish.Questions("Stain")

	Q137_ColorFinish_Stainingmode = Group41_ColorFinish.Questions("Staining mode")

	Q138_ColorFinish_StainingKitQuantity = Group41_ColorFinish.Questions("Staining Kit Quantity")

	Q162_ColorFinish_ExteriorKickPanelColor = Group41_ColorFinish.Questions("Exterior Kick Panel Color")

	' Last local lookup; from here on a field is Nothing when the window has no group of this name
	' or the group yields nothing for that question name.
	Q163_ColorFinish_InteriorKickPanelColor = Group41_ColorFinish.Questions("Interior Kick Panel Color")

End If
' The fallback runs only for a window with a parent. A window without one keeps any unresolved
' field as Nothing, which the guarded answer copy at the end tolerates.
If Not oWindow.ParentWindow Is Nothing Then

	' qtemp is a scratch slot handed to every FindQuestion call in this block and never read
	' afterwards in this method.
	Dim qtemp As QuestionGroup = Nothing

	' Fields are not cleared before the lookups, so a question bound by an earlier run, or by the
	' local group above, counts as found and is not looked up again in the parent. For example, if
	' this window has no "Color / Finish" group but its parent does, Q42 is Nothing after the
	' first block, this call is made for it, and the answer phase then copies whatever question
	' the field now refers to.
	If Q42_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qtemp, Q42_ColorFinish_Paint)

	If Q44_ColorFinish_ExteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", qtemp, Q44_ColorFinish_ExteriorPaintColor)

	If Q45_ColorFinish_ExteriorSlabStandardColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Slab Standard Color", qtemp, Q45_ColorFinish_ExteriorSlabStandardColor)

	If Q46_ColorFinish_InteriorPaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", qtemp, Q46_ColorFinish_InteriorPaintColor)

	If Q47_ColorFinish_InteriorSlabColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Slab Color", qtemp, Q47_ColorFinish_InteriorSlabColor)

	If Q71_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Paint Colors", qtemp, Q71_ColorFinish_ExteriorGlassMouldingPaintColors)

	If Q72_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Paint Colors", qtemp, Q72_ColorFinish_InteriorGlassMouldingPaintColors)

	If Q110_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", qtemp, Q110_ColorFinish_PaintColor)

	If Q111_ColorFinish_ScreenColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Screen Color", qtemp, Q111_ColorFinish_ScreenColor)

	If Q112_ColorFinish_BrickmouldPaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Brickmould Paint Colors", qtemp, Q112_ColorFinish_BrickmouldPaintColors)

	If Q113_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qtemp, Q113_ColorFinish_ExteriorColor)

	If Q114_ColorFinish_InteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", qtemp, Q114_ColorFinish_InteriorColor)

	If Q115_ColorFinish_ExteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Paint Colors", qtemp, Q115_ColorFinish_ExteriorFramePaintColors)

	If Q116_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Fiberglass Slab Painting", qtemp, Q116_ColorFinish_ExteriorFiberglassSlabPainting)

	If Q117_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Glass Moulding Painting", qtemp, Q117_ColorFinish_ExteriorGlassMouldingPainting)

	If Q118_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Fiberglass Slab Painting", qtemp, Q118_ColorFinish_InteriorFiberglassSlabPainting)

	If Q119_ColorFinish_InteriorGlassMouldingPainting Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Glass Moulding Painting", qtemp, Q119_ColorFinish_InteriorGlassMouldingPainting)

	If Q121_ColorFinish_ExteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Post Color", qtemp, Q121_ColorFinish_ExteriorPostColor)

	If Q122_ColorFinish_InteriorPostColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Post Color", qtemp, Q122_ColorFinish_InteriorPostColor)

	If Q123_ColorFinish_InteriorFramePaintColors Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Frame Paint Colors", qtemp, Q123_ColorFinish_InteriorFramePaintColors)

	If Q124_ColorFinish_ExteriorFrameStopperColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Frame Stopper Color", qtemp, Q124_ColorFinish_ExteriorFrameStopperColor)

	If Q135_ColorFinish_Stain Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain", qtemp, Q135_ColorFinish_Stain)

	If Q137_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", qtemp, Q137_ColorFinish_Stainingmode)

	If Q138_ColorFinish_StainingKitQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining Kit Quantity", qtemp, Q138_ColorFinish_StainingKitQuantity)

	If Q162_ColorFinish_ExteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Kick Panel Color", qtemp, Q162_ColorFinish_ExteriorKickPanelColor)

	' Last fallback; after it a field can still be Nothing when neither lookup produced the
	' question.
	If Q163_ColorFinish_InteriorKickPanelColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Kick Panel Color", qtemp, Q163_ColorFinish_InteriorKickPanelColor)

End If

' Answers are read once, at the moment this runs, so a later change to the question's answer does
' not reach QV42 until InitQuestions5 runs again.
If Not Q42_ColorFinish_Paint Is Nothing Then QV42_ColorFinish_PaintAnswer = Q42_ColorFinish_Paint.CurrentAnswerBackendName
' A question that stayed unbound leaves its QV field untouched rather than blank, so the field
' keeps its earlier value or its default.
If Not Q44_ColorFinish_ExteriorPaintColor Is Nothing Then QV44_ColorFinish_ExteriorPaintColorAnswer = Q44_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
If Not Q45_ColorFinish_ExteriorSlabStandardColor Is Nothing Then QV45_ColorFinish_ExteriorSlabStandardColorAnswer = Q45_ColorFinish_ExteriorSlabStandardColor.CurrentAnswerBackendName
If Not Q46_ColorFinish_InteriorPaintColor Is Nothing Then QV46_ColorFinish_InteriorPaintColorAnswer = Q46_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
If Not Q47_ColorFinish_InteriorSlabColor Is Nothing Then QV47_ColorFinish_InteriorSlabColorAnswer = Q47_ColorFinish_InteriorSlabColor.CurrentAnswerBackendName
If Not Q71_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing Then QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = Q71_ColorFinish_ExteriorGlassMouldingPaintColors.CurrentAnswerBackendName
If Not Q72_ColorFinish_InteriorGlassMouldingPaintColors Is Nothing Then QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = Q72_ColorFinish_InteriorGlassMouldingPaintColors.CurrentAnswerBackendName
If Not Q110_ColorFinish_PaintColor Is Nothing Then QV110_ColorFinish_PaintColorAnswer = Q110_ColorFinish_PaintColor.CurrentAnswerBackendName
If Not Q111_ColorFinish_ScreenColor Is Nothing Then QV111_ColorFinish_ScreenColorAnswer = Q111_ColorFinish_ScreenColor.CurrentAnswerBackendName
If Not Q112_ColorFinish_BrickmouldPaintColors Is Nothing Then QV112_ColorFinish_BrickmouldPaintColorsAnswer = Q112_ColorFinish_BrickmouldPaintColors.CurrentAnswerBackendName
If Not Q113_ColorFinish_ExteriorColor Is Nothing Then QV113_ColorFinish_ExteriorColorAnswer = Q113_ColorFinish_ExteriorColor.CurrentAnswerBackendName
If Not Q114_ColorFinish_InteriorColor Is Nothing Then QV114_ColorFinish_InteriorColorAnswer = Q114_ColorFinish_InteriorColor.CurrentAnswerBackendName
If Not Q115_ColorFinish_ExteriorFramePaintColors Is Nothing Then QV115_ColorFinish_ExteriorFramePaintColorsAnswer = Q115_ColorFinish_ExteriorFramePaintColors.CurrentAnswerBackendName
' Every line in this phase has the same shape. The Not ... Is Nothing guard keeps an unresolved
' question from raising a null reference on CurrentAnswerBackendName.
If Not Q116_ColorFinish_ExteriorFiberglassSlabPainting Is Nothing Then QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = Q116_ColorFinish_ExteriorFiberglassSlabPainting.CurrentAnswerBackendName
If Not Q117_ColorFinish_ExteriorGlassMouldingPainting Is Nothing Then QV117_ColorFinish_ExteriorGlassMouldingPaintingAnswer = Q117_ColorFinish_ExteriorGlassMouldingPainting.CurrentAnswerBackendName
If Not Q118_ColorFinish_InteriorFiberglassSlabPainting Is Nothing Then QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = Q118_ColorFinish_InteriorFiberglassSlabPainting.CurrentAnswerBackendName
If Not Q119_ColorFinish_InteriorGlassMouldingPainting Is Nothing Then QV119_ColorFinish_InteriorGlassMouldingPaintingAnswer = Q119_ColorFinish_InteriorGlassMouldingPainting.CurrentAnswerBackendName
If Not Q121_ColorFinish_ExteriorPostColor Is Nothing Then QV121_ColorFinish_ExteriorPostColorAnswer = Q121_ColorFinish_ExteriorPostColor.CurrentAnswerBackendName
If Not Q122_ColorFinish_InteriorPostColor Is Nothing Then QV122_ColorFinish_InteriorPostColorAnswer = Q122_ColorFinish_InteriorPostColor.CurrentAnswerBackendName
If Not Q123_ColorFinish_InteriorFramePaintColors Is Nothing Then QV123_ColorFinish_InteriorFramePaintColorsAnswer = Q123_ColorFinish_InteriorFramePaintColors.CurrentAnswerBackendName
If Not Q124_ColorFinish_ExteriorFrameStopperColor Is Nothing Then QV124_ColorFinish_ExteriorFrameStopperColorAnswer = Q124_ColorFinish_ExteriorFrameStopperColor.CurrentAnswerBackendName
If Not Q135_ColorFinish_Stain Is Nothing Then QV135_ColorFinish_StainAnswer = Q135_ColorFinish_Stain.CurrentAnswerBackendName
If Not Q137_ColorFinish_Stainingmode Is Nothing Then QV137_ColorFinish_StainingmodeAnswer = Q137_ColorFinish_Stainingmode.CurrentAnswerBackendName
If Not Q138_ColorFinish_StainingKitQuantity Is Nothing Then QV138_ColorFinish_StainingKitQuantityAnswer = Q138_ColorFinish_StainingKitQuantity.CurrentAnswerBackendName
If Not Q162_ColorFinish_ExteriorKickPanelColor Is Nothing Then QV162_ColorFinish_ExteriorKickPanelColorAnswer = Q162_ColorFinish_ExteriorKickPanelColor.CurrentAnswerBackendName
' After this copy, each QV field of this group holds the answer of whichever question its Q field
' refers to, or keeps its previous value if that Q field is Nothing.
If Not Q163_ColorFinish_InteriorKickPanelColor Is Nothing Then QV163_ColorFinish_InteriorKickPanelColorAnswer = Q163_ColorFinish_InteriorKickPanelColor.CurrentAnswerBackendName
End Sub	'InitQuestions5 
' Code to Initialize this window's questions
<JitInPKCachingAttribute()> _
Private Sub InitQuestions6()
' Same three-phase pattern as InitQuestions5, applied to the "Hardware" group; with no window the
' method returns before touching any Hardware field.
If oWindow Is Nothing Then Return

' If the window has no "Hardware" group, every Q field below is left as it was, and binding
' depends on the parent fallback alone.
Group73_Hardware = oWindow.QuestionGroups("Hardware")
If Not Group73_Hardware Is Nothing Then

	' Names containing punctuation, such as "Slab Prep for Door Closer/Panic Bar" or "Finial Type
	' (Ball-Bearing Hinges Only)", must match the window data character for character. The field
	' names drop that punctuation, so search by the quoted string, not the field name, when
	' tracing a question.
	Q74_Hardware_HardwareType = Group73_Hardware.Questions("Hardware Type")

	Q75_Hardware_SlabPrepforDoorCloserPanicBar = Group73_Hardware.Questions("Slab Prep for Door Closer/Panic Bar")

	Q83_Hardware_MultiPointHandleType = Group73_Hardware.Questions("Multi-Point Handle Type")

	Q84_Hardware_HingeType = Group73_Hardware.Questions("Hinge Type")

	Q85_Hardware_FinialTypeBallBearingHingesOnly = Group73_Hardware.Questions("Finial Type (Ball-Bearing Hinges Only)")

	Q86_Hardware_HingesonSidelite = Group73_Hardware.Questions("Hinges on Sidelite")

	Q87_Hardware_KeyedAlike = Group73_Hardware.Questions("Keyed Alike")

	Q88_Hardware_PrepWoodFrameforSecurityPlate = Group73_Hardware.Questions("Prep Wood Frame for Security Plate")

	Q89_Hardware_DoorKnocker = Group73_Hardware.Questions("Door Knocker")

	' Related questions such as an option and its quantity are bound independently; nothing here
	' ties them, so one can be bound while the other stays Nothing.
	Q90_Hardware_DoorKnockerQuantity = Group73_Hardware.Questions("Door Knocker Quantity")

	Q91_Hardware_PeepSite = Group73_Hardware.Questions("Peep Site")

	Q92_Hardware_PeepLocation = Group73_Hardware.Questions("Peep Location")

	Q93_Hardware_PeepQuantity = Group73_Hardware.Questions("Peep Quantity")

	Q94_Hardware_MailSlot = Group73_Hardware.Questions("Mail Slot")

	Q95_Hardware_BoreRequirements = Group73_Hardware.Questions("Bore Requirements")

	Q97_Hardware_BoreHeight = Group73_Hardware.Questions("Bore Height")

	Q99_Hardware_PrepSlabforLatchPlate = Group73_Hardware.Questions("Prep Slab for Latch Plate")

	Q100_Hardware_CustomDummyHandle = Group73_Hardware.Questions("Custom Dummy Handle")

	Q101_Hardware_Deadboltdiameter = Group73_Hardware.Questions("Deadbolt diameter")

	Q102_Hardware_SemiActivePanelBoreRequirements = Group73_Hardware.Questions("Semi Active Panel Bore Requirements")

	Q103_Hardware_Level40SecurityPackage = Group73_Hardware.Questions("Level 40 Security Package")

	Q104_Hardware_StrikeOption = Group73_Hardware.Questions("Strike Option")

	Q105_Hardware_PullBarStyle = Group73_Hardware.Questions("Pull Bar Style")

	Q106_Hardware_PullBarLength = Group73_Hardware.Questions("Pull Bar Length")

	Q107_Hardware_PullBarColor = Group73_Hardware.Questions("Pull Bar Color")

End If
' Parent fallback for Hardware, entered only when the window has a parent; it fills only fields
' the local pass left Nothing.
If Not oWindow.ParentWindow Is Nothing Then

	' This scratch group is local to this block, separate from the one in InitQuestions5, and
	' unused after the calls.
	Dim qtemp As QuestionGroup = Nothing

	' For example, if the window's own "Hardware" group yields "Hardware Type" but not "Pull Bar
	' Color", this call is skipped for Q74 while the last call in this block still queries the
	' parent for Q107.
	If Q74_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", qtemp, Q74_Hardware_HardwareType)

	If Q75_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Slab Prep for Door Closer/Panic Bar", qtemp, Q75_Hardware_SlabPrepforDoorCloserPanicBar)

	If Q83_Hardware_MultiPointHandleType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Type", qtemp, Q83_Hardware_MultiPointHandleType)

	If Q84_Hardware_HingeType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", qtemp, Q84_Hardware_HingeType)

	If Q85_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Finial Type (Ball-Bearing Hinges Only)", qtemp, Q85_Hardware_FinialTypeBallBearingHingesOnly)

	If Q86_Hardware_HingesonSidelite Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinges on Sidelite", qtemp, Q86_Hardware_HingesonSidelite)

	If Q87_Hardware_KeyedAlike Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", qtemp, Q87_Hardware_KeyedAlike)

	If Q88_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Prep Wood Frame for Security Plate", qtemp, Q88_Hardware_PrepWoodFrameforSecurityPlate)

	If Q89_Hardware_DoorKnocker Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", qtemp, Q89_Hardware_DoorKnocker)

	If Q90_Hardware_DoorKnockerQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker Quantity", qtemp, Q90_Hardware_DoorKnockerQuantity)

	If Q91_Hardware_PeepSite Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", qtemp, Q91_Hardware_PeepSite)

	If Q92_Hardware_PeepLocation Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Peep Location", qtemp, Q92_Hardware_PeepLocation)

	If Q93_Hardware_PeepQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Peep Quantity", qtemp, Q93_Hardware_PeepQuantity)

	If Q94_Hardware_MailSlot Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", qtemp, Q94_Hardware_MailSlot)

	If Q95_Hardware_BoreRequirements Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", qtemp, Q95_Hardware_BoreRequirements)

	If Q97_Hardware_BoreHeight Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Bore Height", qtemp, Q97_Hardware_BoreHeight)

	If Q99_Hardware_PrepSlabforLatchPlate Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Prep Slab for Latch Plate", qtemp, Q99_Hardware_PrepSlabforLatchPlate)

	If Q100_Hardware_CustomDummyHandle Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Custom Dummy Handle", qtemp, Q100_Hardware_CustomDummyHandle)

	If Q101_Hardware_Deadboltdiameter Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Deadbolt diameter", qtemp, Q101_Hardware_Deadboltdiameter)

	If Q102_Hardware_SemiActivePanelBoreRequirements Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", qtemp, Q102_Hardware_SemiActivePanelBoreRequirements)

	If Q103_Hardware_Level40SecurityPackage Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", qtemp, Q103_Hardware_Level40SecurityPackage)

	If Q104_Hardware_StrikeOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Strike Option", qtemp, Q104_Hardware_StrikeOption)

	If Q105_Hardware_PullBarStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Style", qtemp, Q105_Hardware_PullBarStyle)

	If Q106_Hardware_PullBarLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Length", qtemp, Q106_Hardware_PullBarLength)

	' After this call any Hardware field still Nothing is skipped by the answer phase below.
	If Q107_Hardware_PullBarColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Color", qtemp, Q107_Hardware_PullBarColor)

End If

' Snapshot of each bound Hardware question's backend answer name; rerun InitQuestions6 to pick up
' answers changed later.
If Not Q74_Hardware_HardwareType Is Nothing Then QV74_Hardware_HardwareTypeAnswer = Q74_Hardware_HardwareType.CurrentAnswerBackendName
If Not Q75_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then QV75_Hardware_SlabPrepforDoorCloserPanicBarAnswer = Q75_Hardware_SlabPrepforDoorCloserPanicBar.CurrentAnswerBackendName
If Not Q83_Hardware_MultiPointHandleType Is Nothing Then QV83_Hardware_MultiPointHandleTypeAnswer = Q83_Hardware_MultiPointHandleType.CurrentAnswerBackendName
If Not Q84_Hardware_HingeType Is Nothing Then QV84_Hardware_HingeTypeAnswer = Q84_Hardware_HingeType.CurrentAnswerBackendName
If Not Q85_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then QV85_Hardware_FinialTypeBallBearingHingesOnlyAnswer = Q85_Hardware_FinialTypeBallBearingHingesOnly.CurrentAnswerBackendName
If Not Q86_Hardware_HingesonSidelite Is Nothing Then QV86_Hardware_HingesonSideliteAnswer = Q86_Hardware_HingesonSidelite.CurrentAnswerBackendName
If Not Q87_Hardware_KeyedAlike Is Nothing Then QV87_Hardware_KeyedAlikeAnswer = Q87_Hardware_KeyedAlike.CurrentAnswerBackendName
If Not Q88_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then QV88_Hardware_PrepWoodFrameforSecurityPlateAnswer = Q88_Hardware_PrepWoodFrameforSecurityPlate.CurrentAnswerBackendName
If Not Q89_Hardware_DoorKnocker Is Nothing Then QV89_Hardware_DoorKnockerAnswer = Q89_Hardware_DoorKnocker.CurrentAnswerBackendName
' Quantity answers such as this one are stored as whatever CurrentAnswerBackendName returns, with
' no numeric conversion in this method.
If Not Q90_Hardware_DoorKnockerQuantity Is Nothing Then QV90_Hardware_DoorKnockerQuantityAnswer = Q90_Hardware_DoorKnockerQuantity.CurrentAnswerBackendName
If Not Q91_Hardware_PeepSite Is Nothing Then QV91_Hardware_PeepSiteAnswer = Q91_Hardware_PeepSite.CurrentAnswerBackendName
If Not Q92_Hardware_PeepLocation Is Nothing Then QV92_Hardware_PeepLocationAnswer = Q92_Hardware_PeepLocation.CurrentAnswerBackendName
If Not Q93_Hardware_PeepQuantity Is Nothing Then QV93_Hardware_PeepQuantityAnswer = Q93_Hardware_PeepQuantity.CurrentAnswerBackendName
If Not Q94_Hardware_MailSlot Is Nothing Then QV94_Hardware_MailSlotAnswer = Q94_Hardware_MailSlot.CurrentAnswerBackendName
If Not Q95_Hardware_BoreRequirements Is Nothing Then QV95_Hardware_BoreRequirementsAnswer = Q95_Hardware_BoreRequirements.CurrentAnswerBackendName
If Not Q97_Hardware_BoreHeight Is Nothing Then QV97_Hardware_BoreHeightAnswer = Q97_Hardware_BoreHeight.CurrentAnswerBackendName
If Not Q99_Hardware_PrepSlabforLatchPlate Is Nothing Then QV99_Hardware_PrepSlabforLatchPlateAnswer = Q99_Hardware_PrepSlabforLatchPlate.CurrentAnswerBackendName
If Not Q100_Hardware_CustomDummyHandle Is Nothing Then QV100_Hardware_CustomDummyHandleAnswer = Q100_Hardware_CustomDummyHandle.CurrentAnswerBackendName
If Not Q101_Hardware_Deadboltdiameter Is Nothing Then QV101_Hardware_DeadboltdiameterAnswer = Q101_Hardware_Deadboltdiameter.CurrentAnswerBackendName
If Not Q102_Hardware_SemiActivePanelBoreRequirements Is Nothing Then QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = Q102_Hardware_SemiActivePanelBoreRequirements.CurrentAnswerBackendName
If Not Q103_Hardware_Level40SecurityPackage Is Nothing Then QV103_Hardware_Level40SecurityPackageAnswer = Q103_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
If Not Q104_Hardware_StrikeOption Is Nothing Then QV104_Hardware_StrikeOptionAnswer = Q104_Hardware_StrikeOption.CurrentAnswerBackendName
If Not Q105_Hardware_PullBarStyle Is Nothing Then QV105_Hardware_PullBarStyleAnswer = Q105_Hardware_PullBarStyle.CurrentAnswerBackendName
If Not Q106_Hardware_PullBarLength Is Nothing Then QV106_Hardware_PullBarLengthAnswer = Q106_Hardware_PullBarLength.CurrentAnswerBackendName
' QV fields whose questions stayed unbound keep their earlier values. Checking the matching Q
' field for Nothing is the way to tell whether this call refreshed a QV field.
If Not Q107_Hardware_PullBarColor Is Nothing Then QV107_Hardware_PullBarColorAnswer = Q107_Hardware_PullBarColor.CurrentAnswerBackendName
End Sub	'InitQuestions6 
End Class	'WindowInfo_PB1

#End Region

End Class	'GeneratedScript_Pricing	
