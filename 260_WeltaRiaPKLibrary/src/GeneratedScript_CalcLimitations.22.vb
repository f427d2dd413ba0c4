' Compiled only when the conditional constant TARGET_DB is not "INFORMIX", this part of the
' WindowInfo_LIM nested class binds the configurator questions of the Hardware, Frame, Door Panel
' and Sidelite Panel groups to typed fields and takes a snapshot of their current answers. Each
' InitQuestions method follows the same three steps in the same order. First it reads the group
' from the current window by name and binds questions by their display text. Next it asks the
' parent window's FindQuestion for any question that is still unbound. Last it copies each bound
' question's backend answer name or float value into a matching QV field. The Q and QV fields are
' shared state of the class, so whatever reads the QV fields sees the answers as they stood at the
' last call, not the live values.
#If TARGET_DB <> "INFORMIX" Then

Imports System
Imports System.math
Imports System.text
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.ServiceLayer
Imports ZALDETIA.LookupData
Imports ZALDETIA.SecurityInterface

Imports PK25.ParadigmPlus.Interface
Imports ZALDETIA.Services.AccessControl
Imports WeltaRia
Imports PK25.AppDefLib
Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

    Partial Private Class WindowInfo_LIM
        ''' <summary>
        ''' Binds the Hardware group's questions (hardware type, hinge, bore settings, security bar,
        ''' footlock, lock type and colour) and caches their current answers into the QV fields. It
        ''' can run again to refresh the snapshot, because each step only overwrites fields it can
        ''' resolve.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            ' With no window there is nothing to look in, so the method returns early and every Q
            ' and QV field keeps whatever value it already had.
            If oWindow Is Nothing Then Return
            ' The group field is overwritten on every call. If the window has no Hardware group,
            ' it becomes Nothing, the direct lookups below are skipped, and the question fields
            ' are left as they were instead of being cleared.
            Group4_Hardware = oWindow.QuestionGroups("Hardware")
            If Group4_Hardware IsNot Nothing Then
                ' Lookups use the exact question text shown in the model. Each key here must match
                ' the text passed to FindQuestion in the parent fallback below, or the two paths
                ' will resolve different questions.
                Q5_Hardware_HardwareType = Group4_Hardware.Questions("Hardware Type")
                Q6_Hardware_HingeType = Group4_Hardware.Questions("Hinge Type")
                Q41_Hardware_BoreRequirements = Group4_Hardware.Questions("Bore Requirements")
                Q42_Hardware_SemiActivePanelBoreRequirements = Group4_Hardware.Questions("Semi Active Panel Bore Requirements")
                Q43_Hardware_CustomBoreHeightFreeNumeric = Group4_Hardware.Questions("Custom Bore Height")
                Q44_Hardware_BoreHeight = Group4_Hardware.Questions("Bore Height")
                Q93_Hardware_SecurityBar = Group4_Hardware.Questions("Security Bar")
                Q94_Hardware_Footlock = Group4_Hardware.Questions("Footlock")
                Q96_Hardware_LockType = Group4_Hardware.Questions("Lock Type")
                Q97_Hardware_LockColor = Group4_Hardware.Questions("Lock Color")
            End If
            ' Fallback for windows that do not carry the group themselves. Only fields that are
            ' still Nothing are searched on the parent window, so a question found directly on
            ' this window always takes priority over the parent's copy.
            If oWindow.ParentWindow IsNot Nothing Then
                ' grp only receives the group that FindQuestion hands back through its ByRef
                ' parameter. This method never reads it, and one variable is reused for every
                ' search.
                Dim grp As QuestionGroup = Nothing
                ' The question field itself is passed as the ByRef output, so a successful search
                ' assigns it directly. If the search finds nothing, the null checks in the caching
                ' step skip that question.
                If Q5_Hardware_HardwareType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", grp, Q5_Hardware_HardwareType)
                If Q6_Hardware_HingeType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", grp, Q6_Hardware_HingeType)
                If Q41_Hardware_BoreRequirements Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", grp, Q41_Hardware_BoreRequirements)
                If Q42_Hardware_SemiActivePanelBoreRequirements Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", grp, Q42_Hardware_SemiActivePanelBoreRequirements)
                If Q43_Hardware_CustomBoreHeightFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Custom Bore Height", grp, Q43_Hardware_CustomBoreHeightFreeNumeric)
                If Q44_Hardware_BoreHeight Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Bore Height", grp, Q44_Hardware_BoreHeight)
                If Q93_Hardware_SecurityBar Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", grp, Q93_Hardware_SecurityBar)
                If Q94_Hardware_Footlock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", grp, Q94_Hardware_Footlock)
                If Q96_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", grp, Q96_Hardware_LockType)
                If Q97_Hardware_LockColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", grp, Q97_Hardware_LockColor)
            End If
            ' Caching runs after the fallback so that questions bound from the parent window are
            ' also captured. A QV field is written only when its question is bound; otherwise it
            ' keeps its previous value, which is its type default on the first run.
            If Q5_Hardware_HardwareType IsNot Nothing Then QV5_Hardware_HardwareTypeAnswer = Q5_Hardware_HardwareType.CurrentAnswerBackendName
            If Q41_Hardware_BoreRequirements IsNot Nothing Then QV41_Hardware_BoreRequirementsAnswer = Q41_Hardware_BoreRequirements.CurrentAnswerBackendName
            If Q42_Hardware_SemiActivePanelBoreRequirements IsNot Nothing Then QV42_Hardware_SemiActivePanelBoreRequirementsAnswer = Q42_Hardware_SemiActivePanelBoreRequirements.CurrentAnswerBackendName
            ' Free-numeric questions are read through CurrentFloatValue instead of a backend
            ' answer name. A typed custom bore height therefore lands in this QV field as a
            ' number, while the bore height choice in the next line is stored as a name.
            If Q43_Hardware_CustomBoreHeightFreeNumeric IsNot Nothing Then QV43_Hardware_CustomBoreHeightFloatValue = Q43_Hardware_CustomBoreHeightFreeNumeric.CurrentFloatValue
            If Q44_Hardware_BoreHeight IsNot Nothing Then QV44_Hardware_BoreHeightAnswer = Q44_Hardware_BoreHeight.CurrentAnswerBackendName
            If Q93_Hardware_SecurityBar IsNot Nothing Then QV93_Hardware_SecurityBarAnswer = Q93_Hardware_SecurityBar.CurrentAnswerBackendName
            If Q94_Hardware_Footlock IsNot Nothing Then QV94_Hardware_FootlockAnswer = Q94_Hardware_Footlock.CurrentAnswerBackendName
            If Q96_Hardware_LockType IsNot Nothing Then QV96_Hardware_LockTypeAnswer = Q96_Hardware_LockType.CurrentAnswerBackendName
            If Q97_Hardware_LockColor IsNot Nothing Then QV97_Hardware_LockColorAnswer = Q97_Hardware_LockColor.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Binds the Frame group, the largest set here: thickness, jamb, sill, moulding, material
        ''' and weatherstrip questions. It uses the same three steps as the Hardware method: direct
        ''' lookup, parent fallback, then a snapshot of answers.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions3()
            ' Same early exit as the other methods: with no window, nothing is bound and no cached
            ' value changes.
            If oWindow Is Nothing Then Return
            ' Reassigned on every call. A missing Frame group leaves all Frame question fields
            ' untouched and relies entirely on the parent fallback for any that are still Nothing.
            Group7_Frame = oWindow.QuestionGroups("Frame")
            If Group7_Frame IsNot Nothing Then
                Q8_Frame_FrameThickness = Group7_Frame.Questions("Frame Thickness")
                Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric = Group7_Frame.Questions("Custom Exterior Jamb Extension Depth")
                Q19_Frame_CustomJambOverallWidth = Group7_Frame.Questions("Custom Jamb Overall Width")
                Q21_Frame_ExteriorFrameMaterial = Group7_Frame.Questions("Exterior Frame Material")
                Q22_Frame_PVCMultipurposemoulding = Group7_Frame.Questions("PVC Multipurpose moulding")
                Q25_Frame_SillExtendedtositbrickmould = Group7_Frame.Questions("Sill Extended to sit brickmould")
                Q26_Frame_BrickmouldorNailFin = Group7_Frame.Questions("Brickmould or Nail Fin")
                Q27_Frame_SillExtension = Group7_Frame.Questions("Sill Extension")
                Q28_Frame_JambWidth = Group7_Frame.Questions("Jamb Width")
                Q29_Frame_SillDepth = Group7_Frame.Questions("Sill Depth")
                ' This uses the same "Sill Depth" key as the line above, so Q29 and Q55 both refer
                ' to whatever question that lookup returns. Below, Q29 is cached as a backend
                ' answer name and Q55 as a float value, which gives two readings of one question.
                Q55_Frame_SillDepthFreeNumeric = Group7_Frame.Questions("Sill Depth")
                Q56_Frame_SillType = Group7_Frame.Questions("Sill Type")
                ' Shares the "Custom Jamb Overall Width" key with Q19, so both fields hold the
                ' same question. In this method only the float reading through Q57 is cached.
                Q57_Frame_CustomJambOverallWidthFreeNumeric = Group7_Frame.Questions("Custom Jamb Overall Width")
                Q64_Frame_InteriorPostMaterial = Group7_Frame.Questions("Interior Post Material")
                Q71_Frame_WeatherstripColor = Group7_Frame.Questions("Weatherstrip Color")
                Q73_Frame_CustomInteriorJambExtensionWidth = Group7_Frame.Questions("Custom Interior Jamb Extension Width")
                ' The key contains a slash and parentheses that must match the model text
                ' character for character. The parent fallback repeats the same literal, so both
                ' must change together.
                Q85_Frame_SillwHornLengthtiptotipFreeNumeric = Group7_Frame.Questions("Sill w/Horn Length (tip to tip)")
                Q86_Frame_SillHornLength = Group7_Frame.Questions("Sill Horn Length")
                Q98_Frame_OtherJambExtensionWidth = Group7_Frame.Questions("Other Jamb Extension Width")
                Q99_Frame_BaseJambDepthFreeNumeric = Group7_Frame.Questions("Base Jamb Depth")
                ' Doubled quotes are how VB escapes a quote inside a string, so the key is the
                ' text Interior PVC "J" Trim 3/4" with three literal quote marks. The fallback
                ' below uses the identical literal.
                Q103_Frame_InteriorPVCJTrim34 = Group7_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
                Q104_Frame_InteriorFrameMaterial = Group7_Frame.Questions("Interior Frame Material")
                Q106_Frame_AnodizedSillExtension = Group7_Frame.Questions("Anodized Sill Extension")
                Q110_Frame_TransomFrameMaterial = Group7_Frame.Questions("Transom Frame Material")
            End If
            ' Parent fallback for Frame questions. Each one that is still Nothing is searched by
            ' group name "Frame" and its question text, and the field is filled through the ByRef
            ' argument.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Holder for the group output of FindQuestion. It is not read afterwards.
                Dim grp As QuestionGroup = Nothing
                If Q8_Frame_FrameThickness Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", grp, Q8_Frame_FrameThickness)
                If Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Depth", grp, Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric)
                If Q19_Frame_CustomJambOverallWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", grp, Q19_Frame_CustomJambOverallWidth)
                If Q21_Frame_ExteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", grp, Q21_Frame_ExteriorFrameMaterial)
                If Q22_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", grp, Q22_Frame_PVCMultipurposemoulding)
                If Q25_Frame_SillExtendedtositbrickmould Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", grp, Q25_Frame_SillExtendedtositbrickmould)
                If Q26_Frame_BrickmouldorNailFin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", grp, Q26_Frame_BrickmouldorNailFin)
                If Q27_Frame_SillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", grp, Q27_Frame_SillExtension)
                If Q28_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", grp, Q28_Frame_JambWidth)
                If Q29_Frame_SillDepth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", grp, Q29_Frame_SillDepth)
                ' A second search with the same names as the Q29 search just above. When the
                ' direct lookup missed "Sill Depth", both fields are resolved separately from the
                ' parent by identical arguments.
                If Q55_Frame_SillDepthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Depth", grp, Q55_Frame_SillDepthFreeNumeric)
                If Q56_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", grp, Q56_Frame_SillType)
                ' Like Sill Depth, this repeats the Q19 search with the same names, so Q57 ends up
                ' bound to the same parent question.
                If Q57_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", grp, Q57_Frame_CustomJambOverallWidthFreeNumeric)
                If Q64_Frame_InteriorPostMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Post Material", grp, Q64_Frame_InteriorPostMaterial)
                If Q71_Frame_WeatherstripColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", grp, Q71_Frame_WeatherstripColor)
                If Q73_Frame_CustomInteriorJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", grp, Q73_Frame_CustomInteriorJambExtensionWidth)
                If Q85_Frame_SillwHornLengthtiptotipFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill w/Horn Length (tip to tip)", grp, Q85_Frame_SillwHornLengthtiptotipFreeNumeric)
                If Q86_Frame_SillHornLength Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Horn Length", grp, Q86_Frame_SillHornLength)
                If Q98_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", grp, Q98_Frame_OtherJambExtensionWidth)
                If Q99_Frame_BaseJambDepthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", grp, Q99_Frame_BaseJambDepthFreeNumeric)
                If Q103_Frame_InteriorPVCJTrim34 Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", grp, Q103_Frame_InteriorPVCJTrim34)
                If Q104_Frame_InteriorFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", grp, Q104_Frame_InteriorFrameMaterial)
                If Q106_Frame_AnodizedSillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", grp, Q106_Frame_AnodizedSillExtension)
                If Q110_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", grp, Q110_Frame_TransomFrameMaterial)
            End If
            ' Choice questions are cached as backend answer names, and the FreeNumeric fields
            ' below as floats. A QV field changes only when its question is bound at this point.
            If Q8_Frame_FrameThickness IsNot Nothing Then QV8_Frame_FrameThicknessAnswer = Q8_Frame_FrameThickness.CurrentAnswerBackendName
            If Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric IsNot Nothing Then QV18_Frame_CustomExteriorJambExtensionDepthFloatValue = Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric.CurrentFloatValue
            If Q21_Frame_ExteriorFrameMaterial IsNot Nothing Then QV21_Frame_ExteriorFrameMaterialAnswer = Q21_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            If Q22_Frame_PVCMultipurposemoulding IsNot Nothing Then QV22_Frame_PVCMultipurposemouldingAnswer = Q22_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            If Q25_Frame_SillExtendedtositbrickmould IsNot Nothing Then QV25_Frame_SillExtendedtositbrickmouldAnswer = Q25_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
            If Q26_Frame_BrickmouldorNailFin IsNot Nothing Then QV26_Frame_BrickmouldorNailFinAnswer = Q26_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            If Q27_Frame_SillExtension IsNot Nothing Then QV27_Frame_SillExtensionAnswer = Q27_Frame_SillExtension.CurrentAnswerBackendName
            If Q28_Frame_JambWidth IsNot Nothing Then QV28_Frame_JambWidthAnswer = Q28_Frame_JambWidth.CurrentAnswerBackendName
            If Q29_Frame_SillDepth IsNot Nothing Then QV29_Frame_SillDepthAnswer = Q29_Frame_SillDepth.CurrentAnswerBackendName
            ' Float reading of the same "Sill Depth" question that QV29 holds as an answer name,
            ' so the two cached fields come from one question.
            If Q55_Frame_SillDepthFreeNumeric IsNot Nothing Then QV55_Frame_SillDepthFloatValue = Q55_Frame_SillDepthFreeNumeric.CurrentFloatValue
            If Q56_Frame_SillType IsNot Nothing Then QV56_Frame_SillTypeAnswer = Q56_Frame_SillType.CurrentAnswerBackendName
            If Q57_Frame_CustomJambOverallWidthFreeNumeric IsNot Nothing Then QV57_Frame_CustomJambOverallWidthFloatValue = Q57_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            If Q64_Frame_InteriorPostMaterial IsNot Nothing Then QV64_Frame_InteriorPostMaterialAnswer = Q64_Frame_InteriorPostMaterial.CurrentAnswerBackendName
            If Q71_Frame_WeatherstripColor IsNot Nothing Then QV71_Frame_WeatherstripColorAnswer = Q71_Frame_WeatherstripColor.CurrentAnswerBackendName
            If Q85_Frame_SillwHornLengthtiptotipFreeNumeric IsNot Nothing Then QV85_Frame_SillwHornLengthtiptotipFloatValue = Q85_Frame_SillwHornLengthtiptotipFreeNumeric.CurrentFloatValue
            If Q86_Frame_SillHornLength IsNot Nothing Then QV86_Frame_SillHornLengthAnswer = Q86_Frame_SillHornLength.CurrentAnswerBackendName
            If Q98_Frame_OtherJambExtensionWidth IsNot Nothing Then QV98_Frame_OtherJambExtensionWidthAnswer = Q98_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            ' The base jamb depth is taken as a number through CurrentFloatValue, like the other
            ' FreeNumeric fields in this method.
            If Q99_Frame_BaseJambDepthFreeNumeric IsNot Nothing Then QV99_Frame_BaseJambDepthFloatValue = Q99_Frame_BaseJambDepthFreeNumeric.CurrentFloatValue
            If Q103_Frame_InteriorPVCJTrim34 IsNot Nothing Then QV103_Frame_InteriorPVCJTrim34Answer = Q103_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
            If Q104_Frame_InteriorFrameMaterial IsNot Nothing Then QV104_Frame_InteriorFrameMaterialAnswer = Q104_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            If Q110_Frame_TransomFrameMaterial IsNot Nothing Then QV110_Frame_TransomFrameMaterialAnswer = Q110_Frame_TransomFrameMaterial.CurrentAnswerBackendName
        End Sub

        ''' <summary>
        ''' Binds the Door Panel group: glass family, moulding, panel need, slab style, glazing
        ''' method and type, and the custom glass size and height. It then caches their current
        ''' answers.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions4()
            ' Returns without touching any field when there is no window to read from.
            If oWindow Is Nothing Then Return
            ' Overwritten on every call. When the window lacks a Door Panel group, the direct
            ' lookups are skipped and previously bound question fields stay as they were.
            Group9_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group9_DoorPanel IsNot Nothing Then
                Q10_DoorPanel_DoorGlassFamily = Group9_DoorPanel.Questions("Door Glass Family")
                Q11_DoorPanel_GlassMoulding = Group9_DoorPanel.Questions("Glass Moulding")
                Q33_DoorPanel_PanelNeeded = Group9_DoorPanel.Questions("Panel Needed")
                Q40_DoorPanel_SteelSlabStyle = Group9_DoorPanel.Questions("Steel Slab Style")
                Q45_DoorPanel_StandardGlazingMethod = Group9_DoorPanel.Questions("Standard Glazing Method")
                Q66_DoorPanel_GlassSize = Group9_DoorPanel.Questions("Glass Size")
                Q67_DoorPanel_StandardGlazingType = Group9_DoorPanel.Questions("Standard Glazing Type")
                ' The two custom glass entries are free-numeric questions, so their snapshots
                ' below are floats, not answer names.
                Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric = Group9_DoorPanel.Questions("Custom Door Glass Size")
                Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric = Group9_DoorPanel.Questions("Custom Door Glass Height")
            End If
            ' Parent fallback by group name "Door Panel". Only questions still Nothing after the
            ' direct lookup are searched, so the window's own questions are not replaced.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Receives the group output of FindQuestion. It is not used after the searches.
                Dim grp As QuestionGroup = Nothing
                If Q10_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", grp, Q10_DoorPanel_DoorGlassFamily)
                If Q11_DoorPanel_GlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", grp, Q11_DoorPanel_GlassMoulding)
                If Q33_DoorPanel_PanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", grp, Q33_DoorPanel_PanelNeeded)
                If Q40_DoorPanel_SteelSlabStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", grp, Q40_DoorPanel_SteelSlabStyle)
                If Q45_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", grp, Q45_DoorPanel_StandardGlazingMethod)
                If Q66_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", grp, Q66_DoorPanel_GlassSize)
                If Q67_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", grp, Q67_DoorPanel_StandardGlazingType)
                If Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Door Glass Size", grp, Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric)
                If Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Door Glass Height", grp, Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric)
            End If
            ' The snapshot runs after the fallback, so answers from parent-bound questions are
            ' included. Each QV field is updated only if its question is bound, and otherwise
            ' keeps its earlier value.
            If Q10_DoorPanel_DoorGlassFamily IsNot Nothing Then QV10_DoorPanel_DoorGlassFamilyAnswer = Q10_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Q11_DoorPanel_GlassMoulding IsNot Nothing Then QV11_DoorPanel_GlassMouldingAnswer = Q11_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            If Q33_DoorPanel_PanelNeeded IsNot Nothing Then QV33_DoorPanel_PanelNeededAnswer = Q33_DoorPanel_PanelNeeded.CurrentAnswerBackendName
            If Q40_DoorPanel_SteelSlabStyle IsNot Nothing Then QV40_DoorPanel_SteelSlabStyleAnswer = Q40_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            If Q45_DoorPanel_StandardGlazingMethod IsNot Nothing Then QV45_DoorPanel_StandardGlazingMethodAnswer = Q45_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            If Q66_DoorPanel_GlassSize IsNot Nothing Then QV66_DoorPanel_GlassSizeAnswer = Q66_DoorPanel_GlassSize.CurrentAnswerBackendName
            If Q67_DoorPanel_StandardGlazingType IsNot Nothing Then QV67_DoorPanel_StandardGlazingTypeAnswer = Q67_DoorPanel_StandardGlazingType.CurrentAnswerBackendName
            ' The custom size and height are stored through CurrentFloatValue. A typed glass
            ' height therefore lands here as a number, not a backend name.
            If Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric IsNot Nothing Then QV68_DoorPanel_CustomDoorGlassSizeFloatValue = Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric.CurrentFloatValue
            If Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric IsNot Nothing Then QV69_DoorPanel_CustomDoorGlassHeightFloatValue = Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric.CurrentFloatValue
        End Sub

        ''' <summary>
        ''' Binds the Sidelite Panel group (glass family, moulding, panel need, custom glass size,
        ''' steel style and glass size) and caches the answers, following the same order as the
        ''' other InitQuestions methods.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions5()
            ' Early exit: without a window, the sidelite fields and their cached answers keep
            ' their current values.
            If oWindow Is Nothing Then Return
            ' Reassigned on every call. A window without a Sidelite Panel group skips the direct
            ' lookups and depends on the parent search below.
            Group12_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group12_SidelitePanel IsNot Nothing Then
                Q13_SidelitePanel_SideliteGlassFamily = Group12_SidelitePanel.Questions("Sidelite Glass Family")
                Q14_SidelitePanel_SideliteGlassMoulding = Group12_SidelitePanel.Questions("Sidelite Glass Moulding")
                Q34_SidelitePanel_SidelitePanelNeeded = Group12_SidelitePanel.Questions("Sidelite Panel Needed")
                ' The custom glass size is free-numeric, so it is read later as a float while the
                ' other sidelite questions are read as answer names.
                Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric = Group12_SidelitePanel.Questions("Sidelite Custom Glass Size")
                Q62_SidelitePanel_SteelSideliteStyle = Group12_SidelitePanel.Questions("Steel Sidelite Style")
                Q70_SidelitePanel_SideliteGlassSize = Group12_SidelitePanel.Questions("Sidelite Glass Size")
            End If
            ' Parent fallback by group name "Sidelite Panel", searched only for questions the
            ' direct lookup left as Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Holder for FindQuestion's group output. It is not read after the searches.
                Dim grp As QuestionGroup = Nothing
                If Q13_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", grp, Q13_SidelitePanel_SideliteGlassFamily)
                If Q14_SidelitePanel_SideliteGlassMoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", grp, Q14_SidelitePanel_SideliteGlassMoulding)
                If Q34_SidelitePanel_SidelitePanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Panel Needed", grp, Q34_SidelitePanel_SidelitePanelNeeded)
                If Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Size", grp, Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)
                If Q62_SidelitePanel_SteelSideliteStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", grp, Q62_SidelitePanel_SteelSideliteStyle)
                If Q70_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", grp, Q70_SidelitePanel_SideliteGlassSize)
            End If
            ' Caches backend answer names for the choice questions. This must follow the fallback
            ' so that parent-bound sidelite questions are captured too.
            If Q13_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV13_SidelitePanel_SideliteGlassFamilyAnswer = Q13_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Q14_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then QV14_SidelitePanel_SideliteGlassMouldingAnswer = Q14_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            If Q34_SidelitePanel_SidelitePanelNeeded IsNot Nothing Then QV34_SidelitePanel_SidelitePanelNeededAnswer = Q34_SidelitePanel_SidelitePanelNeeded.CurrentAnswerBackendName
            ' Float snapshot of the custom glass size. Like every QV field here, it stays
            ' unchanged when its question cannot be bound.
            If Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric IsNot Nothing Then QV60_SidelitePanel_SideliteCustomGlassSizeFloatValue = Q60_SidelitePanel_SideliteCustomGlassSizeFreeNumeric.CurrentFloatValue
            If Q62_SidelitePanel_SteelSideliteStyle IsNot Nothing Then QV62_SidelitePanel_SteelSideliteStyleAnswer = Q62_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            If Q70_SidelitePanel_SideliteGlassSize IsNot Nothing Then QV70_SidelitePanel_SideliteGlassSizeAnswer = Q70_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
        End Sub

    End Class

End Class
#End If
