' Binds the fields of the nested WindowInfo_WNF to the questions of a window's "Hardware" group,
' looking each one up by its exact display text, and then records the current backend answer name
' of a chosen subset in matching QV fields. The work runs in three passes that must stay in this
' order: the window's own group first, then the parent window for any field still Nothing, and
' only then the answer pass, so answers from questions found only on the parent are included. All
' results live in fields of the partial class, where other members of the class can read them
' after InitQuestions4 has run. No pass clears a field, so a field that no pass reaches keeps
' whatever it held before.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    Partial Private Class WindowInfo_WNF
        ''' <summary>
        ''' Fills the Hardware Q fields and the QV answer fields derived from them. It ends at once,
        ''' touching no field, when oWindow is Nothing. Calling it again re-runs every lookup, but
        ''' fields that the new lookups do not reach keep their earlier values rather than being
        ''' reset.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions4()
            ' This guard has to come before any member access on oWindow, because both the group
            ' lookup and the ParentWindow check below go through it.
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' The group is looked up by the name "Hardware", and the same text is what the parent
            ' pass passes to FindQuestion. The result is kept in a field rather than a local, so
            ' it stays reachable by the rest of the class after this method returns.
            Group19_Hardware = oWindow.QuestionGroups("Hardware")
            ' When the group is missing, this whole block is skipped and no Q field is assigned
            ' here. Each field then keeps its prior value (Nothing on a fresh instance) until the
            ' parent pass below tries to resolve it.
            If Not Group19_Hardware Is Nothing Then
                ' Each field is bound by the question's display text, not by the number in the
                ' field name. If that text changes in the data and the string here does not, the
                ' field is left to the parent fallback or stays unset.
                Q20_Hardware_LockType = Group19_Hardware.Questions("Lock Type")
                Q41_Hardware_SlabPrepforDoorCloserPanicBar = Group19_Hardware.Questions("Slab Prep for Door Closer/Panic Bar")
                Q58_Hardware_PeepSite = Group19_Hardware.Questions("Peep Site")
                Q59_Hardware_MailSlot = Group19_Hardware.Questions("Mail Slot")
                Q60_Hardware_DoorKnocker = Group19_Hardware.Questions("Door Knocker")
                Q61_Hardware_BoreRequirements = Group19_Hardware.Questions("Bore Requirements")
                Q70_Hardware_Level40SecurityPackage = Group19_Hardware.Questions("Level 40 Security Package")
                Q71_Hardware_StrikeOption = Group19_Hardware.Questions("Strike Option")
                ' Q163 is one of the questions whose answer is copied to a QV field at the end of
                ' the method, so changing this lookup also changes
                ' QV163_Hardware_HardwareTypeAnswer.
                Q163_Hardware_HardwareType = Group19_Hardware.Questions("Hardware Type")
                ' Q192 and Q194 below both look up "Hinge Type" with the same key, so both get the
                ' result of the same lookup. Only Q194 feeds a cached answer (QV194) at the end.
                Q192_Hardware_HingeType = Group19_Hardware.Questions("Hinge Type")
                Q193_Hardware_HingesonSidelite = Group19_Hardware.Questions("Hinges on Sidelite")
                Q194_Hardware_HingeType = Group19_Hardware.Questions("Hinge Type")
                Q195_Hardware_FinialTypeBallBearingHingesOnly = Group19_Hardware.Questions("Finial Type (Ball-Bearing Hinges Only)")
                ' "Bore Height" is also looked up twice, for Q196 and Q197. Q197 is the one whose
                ' answer is cached.
                Q196_Hardware_BoreHeight = Group19_Hardware.Questions("Bore Height")
                Q197_Hardware_BoreHeight = Group19_Hardware.Questions("Bore Height")
                Q198_Hardware_CustomBoreHeight = Group19_Hardware.Questions("Custom Bore Height")
                ' Q61 above and Q199 here share the key "Bore Requirements". The answer pass reads
                ' Q199 only.
                Q199_Hardware_BoreRequirements = Group19_Hardware.Questions("Bore Requirements")
                Q200_Hardware_BoreBackset = Group19_Hardware.Questions("Bore Backset")
                ' Same pattern again: Q201 and Q202 share one key, and Q202 is read for QV202.
                ' Handle diameter (Q203/Q204) and deadbolt diameter (Q206/Q207) repeat it, and in
                ' each pair the second field is the one cached.
                Q201_Hardware_SemiActivePanelBoreRequirements = Group19_Hardware.Questions("Semi Active Panel Bore Requirements")
                Q202_Hardware_SemiActivePanelBoreRequirements = Group19_Hardware.Questions("Semi Active Panel Bore Requirements")
                Q203_Hardware_Handlediameter = Group19_Hardware.Questions("Handle diameter")
                Q204_Hardware_Handlediameter = Group19_Hardware.Questions("Handle diameter")
                Q205_Hardware_OtherHandleDiameter = Group19_Hardware.Questions("Other Handle Diameter")
                Q206_Hardware_Deadboltdiameter = Group19_Hardware.Questions("Deadbolt diameter")
                Q207_Hardware_Deadboltdiameter = Group19_Hardware.Questions("Deadbolt diameter")
                Q208_Hardware_OtherDeadboltDiameter = Group19_Hardware.Questions("Other Deadbolt Diameter")
                Q209_Hardware_CentertoCenterdistanceinches = Group19_Hardware.Questions("Center to Center distance (inches)")
                Q210_Hardware_MultiPointHandleType = Group19_Hardware.Questions("Multi-Point Handle Type")
                Q211_Hardware_MultiPointHandleFinish = Group19_Hardware.Questions("Multi-Point Handle Finish")
                Q212_Hardware_MultiPointHandleModel = Group19_Hardware.Questions("Multi-Point Handle Model")
                ' Q213 and Q214 share "Custom Dummy Handle". The cached answer comes from Q214.
                Q213_Hardware_CustomDummyHandle = Group19_Hardware.Questions("Custom Dummy Handle")
                Q214_Hardware_CustomDummyHandle = Group19_Hardware.Questions("Custom Dummy Handle")
                Q215_Hardware_CustomDummyHandleSize = Group19_Hardware.Questions("Custom Dummy Handle Size")
                Q216_Hardware_KeyedAlike = Group19_Hardware.Questions("Keyed Alike")
                Q217_Hardware_PrepWoodFrameforSecurityPlate = Group19_Hardware.Questions("Prep Wood Frame for Security Plate")
                ' Door Knocker, Peep Site and Mail Slot each appear both in the lower-numbered
                ' fields (Q60, Q58, Q59) and in this later run (Q218, Q220, Q227). Only the fields
                ' in this later run feed QV answers.
                Q218_Hardware_DoorKnocker = Group19_Hardware.Questions("Door Knocker")
                Q219_Hardware_DoorKnockerQuantity = Group19_Hardware.Questions("Door Knocker Quantity")
                Q220_Hardware_PeepSite = Group19_Hardware.Questions("Peep Site")
                Q221_Hardware_PeepLocation = Group19_Hardware.Questions("Peep Location")
                Q222_Hardware_PeepLocation = Group19_Hardware.Questions("Peep Location")
                Q223_Hardware_DoorViewerLocationfromTopofSlab = Group19_Hardware.Questions("Door Viewer Location from Top of Slab")
                Q224_Hardware_PeepDiameter = Group19_Hardware.Questions("Peep Diameter")
                Q225_Hardware_DoorViewerLocationfromLeftEdgeofSlab = Group19_Hardware.Questions("Door Viewer Location from Left Edge of Slab")
                Q226_Hardware_PeepQuantity = Group19_Hardware.Questions("Peep Quantity")
                Q227_Hardware_MailSlot = Group19_Hardware.Questions("Mail Slot")
                ' Q228 and Q229 share one key, and QV229 is taken from Q229.
                Q228_Hardware_MailSlotCenteredabouttheWidth = Group19_Hardware.Questions("Mail Slot Centered about the Width")
                Q229_Hardware_MailSlotCenteredabouttheWidth = Group19_Hardware.Questions("Mail Slot Centered about the Width")
                Q230_Hardware_LeftofSlabtoLeftEdgeofSlotInches = Group19_Hardware.Questions("Left of Slab to Left Edge of Slot (Inches)")
                Q231_Hardware_TopofSlabtoTopEdgeofSlotInches = Group19_Hardware.Questions("Top of Slab to Top Edge of Slot (Inches)")
                Q232_Hardware_MailSlotWidth = Group19_Hardware.Questions("Mail Slot Width")
                Q233_Hardware_MailSlotHeight = Group19_Hardware.Questions("Mail Slot Height")
                Q234_Hardware_MailSlotPanelNumber = Group19_Hardware.Questions("Mail Slot Panel Number")
                Q235_Hardware_DrHahnMailbox = Group19_Hardware.Questions("Dr. Hahn Mailbox")
                Q236_Hardware_PrepSlabforLatchPlate = Group19_Hardware.Questions("Prep Slab for Latch Plate")
                ' Q70 and Q237 share "Level 40 Security Package", and only Q237 is cached.
                Q237_Hardware_Level40SecurityPackage = Group19_Hardware.Questions("Level 40 Security Package")
                Q238_Hardware_PullBarStyle = Group19_Hardware.Questions("Pull Bar Style")
                Q239_Hardware_PullBarColor = Group19_Hardware.Questions("Pull Bar Color")
                Q240_Hardware_PullBarLength = Group19_Hardware.Questions("Pull Bar Length")
                ' Q238 and Q241 share "Pull Bar Style", and only Q241 is cached. Likewise Q217 and
                ' Q242 share the security plate prep key, with Q242 cached.
                Q241_Hardware_PullBarStyle = Group19_Hardware.Questions("Pull Bar Style")
                Q242_Hardware_PrepWoodFrameforSecurityPlate = Group19_Hardware.Questions("Prep Wood Frame for Security Plate")
                Q243_Hardware_FrameDeadboltPrep = Group19_Hardware.Questions("Frame Deadbolt Prep")
                ' Q20 and Q324 share "Lock Type". Only Q324 feeds QV324.
                Q324_Hardware_LockType = Group19_Hardware.Questions("Lock Type")
                Q328_Hardware_LockColor = Group19_Hardware.Questions("Lock Color")
                Q337_Hardware_LumaExteriorHandleColor = Group19_Hardware.Questions("Luma Exterior Handle Color")
                Q338_Hardware_LumaInteriorHandleColor = Group19_Hardware.Questions("Luma Interior Handle Color")
                ' "Keyed Option" (Q341/Q345) and "Security Bar" (Q346/Q349) are each looked up
                ' twice as well. The later field of each pair is the one whose answer is cached.
                Q341_Hardware_KeyedOption = Group19_Hardware.Questions("Keyed Option")
                Q342_Hardware_Footlock = Group19_Hardware.Questions("Footlock")
                Q343_Hardware_CustomLockColor = Group19_Hardware.Questions("Custom Lock Color")
                Q344_Hardware_KeyedAlikewith = Group19_Hardware.Questions("Keyed Alike with")
                Q345_Hardware_KeyedOption = Group19_Hardware.Questions("Keyed Option")
                Q346_Hardware_SecurityBar = Group19_Hardware.Questions("Security Bar")
                Q347_Hardware_SliderHandleHeight = Group19_Hardware.Questions("Slider Handle Height")
                Q348_Hardware_CutPanelHandle = Group19_Hardware.Questions("Cut Panel Handle")
                Q349_Hardware_SecurityBar = Group19_Hardware.Questions("Security Bar")
                Q352_Hardware_ReinforcedMeetingSash = Group19_Hardware.Questions("Reinforced Meeting Sash")
                Q354_Hardware_SashLock = Group19_Hardware.Questions("Sash Lock")
                ' This is the last lookup in the own-group pass. A new Hardware question needs a
                ' line here and a matching null-gated fallback in the parent pass below to get the
                ' same two-stage lookup.
                Q424_Hardware_HardwareRequired = Group19_Hardware.Questions("Hardware Required")
            End If
            ' The parent pass runs whether or not the window's own group existed, so a window with
            ' no Hardware group of its own can still have its fields resolved through the parent.
            ' When there is no parent, the pass is skipped and every unresolved field keeps its
            ' current value.
            If Not oWindow.ParentWindow Is Nothing Then
                ' qg is one scratch variable handed to every FindQuestion call in this pass.
                ' Nothing in this method reads it afterward, and each call may leave something
                ' different in it.
                Dim qg As WeltaRia.QuestionGroup = Nothing
                ' Each fallback runs only when its field is Nothing, so a question already found
                ' in the window's own group is never replaced by the parent's. Example: if the own
                ' group supplied "Lock Type" for Q20, this call is skipped; if not, FindQuestion
                ' is asked for "Hardware"/"Lock Type" with Q20 as the target.
                If Q20_Hardware_LockType Is Nothing Then
                    ' The target field is passed as the last argument, and a question found on the
                    ' parent comes back through it. If the field is still Nothing after the call,
                    ' the later checks on it simply skip it.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", qg, Q20_Hardware_LockType)
                End If
                If Q41_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Slab Prep for Door Closer/Panic Bar", qg, Q41_Hardware_SlabPrepforDoorCloserPanicBar)
                End If
                If Q58_Hardware_PeepSite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", qg, Q58_Hardware_PeepSite)
                End If
                If Q59_Hardware_MailSlot Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", qg, Q59_Hardware_MailSlot)
                End If
                If Q60_Hardware_DoorKnocker Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", qg, Q60_Hardware_DoorKnocker)
                End If
                If Q61_Hardware_BoreRequirements Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", qg, Q61_Hardware_BoreRequirements)
                End If
                If Q70_Hardware_Level40SecurityPackage Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", qg, Q70_Hardware_Level40SecurityPackage)
                End If
                If Q71_Hardware_StrikeOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Strike Option", qg, Q71_Hardware_StrikeOption)
                End If
                If Q163_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", qg, Q163_Hardware_HardwareType)
                End If
                If Q192_Hardware_HingeType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", qg, Q192_Hardware_HingeType)
                End If
                If Q193_Hardware_HingesonSidelite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinges on Sidelite", qg, Q193_Hardware_HingesonSidelite)
                End If
                If Q194_Hardware_HingeType Is Nothing Then
                    ' Duplicate-key fields are also resolved separately here. Q192 and Q194 each
                    ' get their own call with identical arguments when neither was set by the
                    ' own-group pass.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", qg, Q194_Hardware_HingeType)
                End If
                If Q195_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Finial Type (Ball-Bearing Hinges Only)", qg, Q195_Hardware_FinialTypeBallBearingHingesOnly)
                End If
                If Q196_Hardware_BoreHeight Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Height", qg, Q196_Hardware_BoreHeight)
                End If
                If Q197_Hardware_BoreHeight Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Height", qg, Q197_Hardware_BoreHeight)
                End If
                If Q198_Hardware_CustomBoreHeight Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Custom Bore Height", qg, Q198_Hardware_CustomBoreHeight)
                End If
                If Q199_Hardware_BoreRequirements Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", qg, Q199_Hardware_BoreRequirements)
                End If
                If Q200_Hardware_BoreBackset Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Backset", qg, Q200_Hardware_BoreBackset)
                End If
                If Q201_Hardware_SemiActivePanelBoreRequirements Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", qg, Q201_Hardware_SemiActivePanelBoreRequirements)
                End If
                If Q202_Hardware_SemiActivePanelBoreRequirements Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", qg, Q202_Hardware_SemiActivePanelBoreRequirements)
                End If
                If Q203_Hardware_Handlediameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Handle diameter", qg, Q203_Hardware_Handlediameter)
                End If
                If Q204_Hardware_Handlediameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Handle diameter", qg, Q204_Hardware_Handlediameter)
                End If
                If Q205_Hardware_OtherHandleDiameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Other Handle Diameter", qg, Q205_Hardware_OtherHandleDiameter)
                End If
                If Q206_Hardware_Deadboltdiameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Deadbolt diameter", qg, Q206_Hardware_Deadboltdiameter)
                End If
                If Q207_Hardware_Deadboltdiameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Deadbolt diameter", qg, Q207_Hardware_Deadboltdiameter)
                End If
                If Q208_Hardware_OtherDeadboltDiameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Other Deadbolt Diameter", qg, Q208_Hardware_OtherDeadboltDiameter)
                End If
                If Q209_Hardware_CentertoCenterdistanceinches Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Center to Center distance (inches)", qg, Q209_Hardware_CentertoCenterdistanceinches)
                End If
                If Q210_Hardware_MultiPointHandleType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Type", qg, Q210_Hardware_MultiPointHandleType)
                End If
                If Q211_Hardware_MultiPointHandleFinish Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Finish", qg, Q211_Hardware_MultiPointHandleFinish)
                End If
                If Q212_Hardware_MultiPointHandleModel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Model", qg, Q212_Hardware_MultiPointHandleModel)
                End If
                If Q213_Hardware_CustomDummyHandle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Custom Dummy Handle", qg, Q213_Hardware_CustomDummyHandle)
                End If
                If Q214_Hardware_CustomDummyHandle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Custom Dummy Handle", qg, Q214_Hardware_CustomDummyHandle)
                End If
                If Q215_Hardware_CustomDummyHandleSize Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Custom Dummy Handle Size", qg, Q215_Hardware_CustomDummyHandleSize)
                End If
                If Q216_Hardware_KeyedAlike Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", qg, Q216_Hardware_KeyedAlike)
                End If
                If Q217_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Prep Wood Frame for Security Plate", qg, Q217_Hardware_PrepWoodFrameforSecurityPlate)
                End If
                If Q218_Hardware_DoorKnocker Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", qg, Q218_Hardware_DoorKnocker)
                End If
                ' Fields that have no QV counterpart, such as Q219, are still resolved here. They
                ' are only bound for use by other members of the class, and this method reads
                ' nothing from them.
                If Q219_Hardware_DoorKnockerQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker Quantity", qg, Q219_Hardware_DoorKnockerQuantity)
                End If
                If Q220_Hardware_PeepSite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", qg, Q220_Hardware_PeepSite)
                End If
                If Q221_Hardware_PeepLocation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Location", qg, Q221_Hardware_PeepLocation)
                End If
                If Q222_Hardware_PeepLocation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Location", qg, Q222_Hardware_PeepLocation)
                End If
                If Q223_Hardware_DoorViewerLocationfromTopofSlab Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Viewer Location from Top of Slab", qg, Q223_Hardware_DoorViewerLocationfromTopofSlab)
                End If
                If Q224_Hardware_PeepDiameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Diameter", qg, Q224_Hardware_PeepDiameter)
                End If
                If Q225_Hardware_DoorViewerLocationfromLeftEdgeofSlab Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Viewer Location from Left Edge of Slab", qg, Q225_Hardware_DoorViewerLocationfromLeftEdgeofSlab)
                End If
                If Q226_Hardware_PeepQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Quantity", qg, Q226_Hardware_PeepQuantity)
                End If
                If Q227_Hardware_MailSlot Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", qg, Q227_Hardware_MailSlot)
                End If
                If Q228_Hardware_MailSlotCenteredabouttheWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot Centered about the Width", qg, Q228_Hardware_MailSlotCenteredabouttheWidth)
                End If
                If Q229_Hardware_MailSlotCenteredabouttheWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot Centered about the Width", qg, Q229_Hardware_MailSlotCenteredabouttheWidth)
                End If
                If Q230_Hardware_LeftofSlabtoLeftEdgeofSlotInches Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Left of Slab to Left Edge of Slot (Inches)", qg, Q230_Hardware_LeftofSlabtoLeftEdgeofSlotInches)
                End If
                If Q231_Hardware_TopofSlabtoTopEdgeofSlotInches Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Top of Slab to Top Edge of Slot (Inches)", qg, Q231_Hardware_TopofSlabtoTopEdgeofSlotInches)
                End If
                If Q232_Hardware_MailSlotWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot Width", qg, Q232_Hardware_MailSlotWidth)
                End If
                If Q233_Hardware_MailSlotHeight Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot Height", qg, Q233_Hardware_MailSlotHeight)
                End If
                If Q234_Hardware_MailSlotPanelNumber Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot Panel Number", qg, Q234_Hardware_MailSlotPanelNumber)
                End If
                If Q235_Hardware_DrHahnMailbox Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Dr. Hahn Mailbox", qg, Q235_Hardware_DrHahnMailbox)
                End If
                If Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Prep Slab for Latch Plate", qg, Q236_Hardware_PrepSlabforLatchPlate)
                End If
                If Q237_Hardware_Level40SecurityPackage Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", qg, Q237_Hardware_Level40SecurityPackage)
                End If
                If Q238_Hardware_PullBarStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Style", qg, Q238_Hardware_PullBarStyle)
                End If
                If Q239_Hardware_PullBarColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Color", qg, Q239_Hardware_PullBarColor)
                End If
                If Q240_Hardware_PullBarLength Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Length", qg, Q240_Hardware_PullBarLength)
                End If
                If Q241_Hardware_PullBarStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Style", qg, Q241_Hardware_PullBarStyle)
                End If
                If Q242_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Prep Wood Frame for Security Plate", qg, Q242_Hardware_PrepWoodFrameforSecurityPlate)
                End If
                If Q243_Hardware_FrameDeadboltPrep Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Frame Deadbolt Prep", qg, Q243_Hardware_FrameDeadboltPrep)
                End If
                ' Q324 is the "Lock Type" field whose answer is cached later, so falling back to
                ' the parent here decides whether QV324 can be filled.
                If Q324_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", qg, Q324_Hardware_LockType)
                End If
                If Q328_Hardware_LockColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", qg, Q328_Hardware_LockColor)
                End If
                If Q337_Hardware_LumaExteriorHandleColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Luma Exterior Handle Color", qg, Q337_Hardware_LumaExteriorHandleColor)
                End If
                If Q338_Hardware_LumaInteriorHandleColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Luma Interior Handle Color", qg, Q338_Hardware_LumaInteriorHandleColor)
                End If
                If Q341_Hardware_KeyedOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", qg, Q341_Hardware_KeyedOption)
                End If
                If Q342_Hardware_Footlock Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", qg, Q342_Hardware_Footlock)
                End If
                If Q343_Hardware_CustomLockColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Custom Lock Color", qg, Q343_Hardware_CustomLockColor)
                End If
                If Q344_Hardware_KeyedAlikewith Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike with", qg, Q344_Hardware_KeyedAlikewith)
                End If
                If Q345_Hardware_KeyedOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", qg, Q345_Hardware_KeyedOption)
                End If
                If Q346_Hardware_SecurityBar Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", qg, Q346_Hardware_SecurityBar)
                End If
                If Q347_Hardware_SliderHandleHeight Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Slider Handle Height", qg, Q347_Hardware_SliderHandleHeight)
                End If
                If Q348_Hardware_CutPanelHandle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Cut Panel Handle", qg, Q348_Hardware_CutPanelHandle)
                End If
                If Q349_Hardware_SecurityBar Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", qg, Q349_Hardware_SecurityBar)
                End If
                If Q352_Hardware_ReinforcedMeetingSash Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Reinforced Meeting Sash", qg, Q352_Hardware_ReinforcedMeetingSash)
                End If
                If Q354_Hardware_SashLock Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", qg, Q354_Hardware_SashLock)
                End If
                ' The parent pass mirrors the own-group list one for one. Keep both lists in step
                ' when adding or removing a question, or a field loses either its primary lookup
                ' or its fallback.
                If Q424_Hardware_HardwareRequired Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Required", qg, Q424_Hardware_HardwareRequired)
                End If
            End If
            ' The answer pass copies the CurrentAnswerBackendName of selected questions into QV
            ' fields. It must come after both lookup passes so that questions found only on the
            ' parent are included. QV fields are assigned only when this method runs.
            If Not Q163_Hardware_HardwareType Is Nothing Then
                ' If Q163 is Nothing, the assignment is skipped and QV163 keeps its earlier value
                ' instead of being cleared. A reader of QV163 alone therefore cannot tell whether
                ' the question was found on this run.
                QV163_Hardware_HardwareTypeAnswer = Q163_Hardware_HardwareType.CurrentAnswerBackendName
            End If
            If Not Q193_Hardware_HingesonSidelite Is Nothing Then
                QV193_Hardware_HingesonSideliteAnswer = Q193_Hardware_HingesonSidelite.CurrentAnswerBackendName
            End If
            If Not Q194_Hardware_HingeType Is Nothing Then
                QV194_Hardware_HingeTypeAnswer = Q194_Hardware_HingeType.CurrentAnswerBackendName
            End If
            ' From here on only the cached field of each duplicated pair is read: Q197 rather than
            ' Q196, and Q199 rather than Q61.
            If Not Q197_Hardware_BoreHeight Is Nothing Then
                QV197_Hardware_BoreHeightAnswer = Q197_Hardware_BoreHeight.CurrentAnswerBackendName
            End If
            If Not Q199_Hardware_BoreRequirements Is Nothing Then
                QV199_Hardware_BoreRequirementsAnswer = Q199_Hardware_BoreRequirements.CurrentAnswerBackendName
            End If
            If Not Q200_Hardware_BoreBackset Is Nothing Then
                QV200_Hardware_BoreBacksetAnswer = Q200_Hardware_BoreBackset.CurrentAnswerBackendName
            End If
            ' QV202 comes from Q202, even though Q201 was resolved by the same text. The same
            ' holds for Q204 over Q203 and Q207 over Q206 just below.
            If Not Q202_Hardware_SemiActivePanelBoreRequirements Is Nothing Then
                QV202_Hardware_SemiActivePanelBoreRequirementsAnswer = Q202_Hardware_SemiActivePanelBoreRequirements.CurrentAnswerBackendName
            End If
            If Not Q204_Hardware_Handlediameter Is Nothing Then
                QV204_Hardware_HandlediameterAnswer = Q204_Hardware_Handlediameter.CurrentAnswerBackendName
            End If
            If Not Q207_Hardware_Deadboltdiameter Is Nothing Then
                QV207_Hardware_DeadboltdiameterAnswer = Q207_Hardware_Deadboltdiameter.CurrentAnswerBackendName
            End If
            If Not Q210_Hardware_MultiPointHandleType Is Nothing Then
                QV210_Hardware_MultiPointHandleTypeAnswer = Q210_Hardware_MultiPointHandleType.CurrentAnswerBackendName
            End If
            ' Q214 rather than Q213 supplies QV214. Q215, the size question, is bound above but
            ' not read in this pass.
            If Not Q214_Hardware_CustomDummyHandle Is Nothing Then
                QV214_Hardware_CustomDummyHandleAnswer = Q214_Hardware_CustomDummyHandle.CurrentAnswerBackendName
            End If
            If Not Q216_Hardware_KeyedAlike Is Nothing Then
                QV216_Hardware_KeyedAlikeAnswer = Q216_Hardware_KeyedAlike.CurrentAnswerBackendName
            End If
            ' Example: if the window's own group lacks "Door Knocker" but the parent has it, Q218
            ' is set by the fallback and its current answer name lands in QV218. If neither has
            ' it, QV218 is left as it was.
            If Not Q218_Hardware_DoorKnocker Is Nothing Then
                QV218_Hardware_DoorKnockerAnswer = Q218_Hardware_DoorKnocker.CurrentAnswerBackendName
            End If
            If Not Q220_Hardware_PeepSite Is Nothing Then
                QV220_Hardware_PeepSiteAnswer = Q220_Hardware_PeepSite.CurrentAnswerBackendName
            End If
            If Not Q222_Hardware_PeepLocation Is Nothing Then
                QV222_Hardware_PeepLocationAnswer = Q222_Hardware_PeepLocation.CurrentAnswerBackendName
            End If
            If Not Q227_Hardware_MailSlot Is Nothing Then
                QV227_Hardware_MailSlotAnswer = Q227_Hardware_MailSlot.CurrentAnswerBackendName
            End If
            If Not Q229_Hardware_MailSlotCenteredabouttheWidth Is Nothing Then
                QV229_Hardware_MailSlotCenteredabouttheWidthAnswer = Q229_Hardware_MailSlotCenteredabouttheWidth.CurrentAnswerBackendName
            End If
            ' Q237 supplies the cached "Level 40 Security Package" answer. Q70, found by the same
            ' text, is not read here.
            If Not Q237_Hardware_Level40SecurityPackage Is Nothing Then
                QV237_Hardware_Level40SecurityPackageAnswer = Q237_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
            End If
            If Not Q241_Hardware_PullBarStyle Is Nothing Then
                QV241_Hardware_PullBarStyleAnswer = Q241_Hardware_PullBarStyle.CurrentAnswerBackendName
            End If
            If Not Q242_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then
                QV242_Hardware_PrepWoodFrameforSecurityPlateAnswer = Q242_Hardware_PrepWoodFrameforSecurityPlate.CurrentAnswerBackendName
            End If
            ' The lock answers are read from Q324 and Q328, not Q20. Because of the parent pass, a
            ' window without its own lock question can still take these answers from the parent's
            ' question.
            If Not Q324_Hardware_LockType Is Nothing Then
                QV324_Hardware_LockTypeAnswer = Q324_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Not Q328_Hardware_LockColor Is Nothing Then
                QV328_Hardware_LockColorAnswer = Q328_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If Not Q345_Hardware_KeyedOption Is Nothing Then
                QV345_Hardware_KeyedOptionAnswer = Q345_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
            ' This is the last cached answer. A new QV field needs its own null-guarded block like
            ' these, placed after both lookup passes so it sees questions resolved by either one.
            If Not Q349_Hardware_SecurityBar Is Nothing Then
                QV349_Hardware_SecurityBarAnswer = Q349_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub
    End Class
End Class
