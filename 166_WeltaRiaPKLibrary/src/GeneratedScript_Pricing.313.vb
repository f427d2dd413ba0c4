' Binds the Hardware and Screen question groups of one window to typed fields of the nested window
' class, so later code can read each question and its answer without repeating name lookups. Each
' initializer first looks questions up by their display text in the window's own group. For any
' that are still Nothing, it asks the parent window. Last, it copies each resolved question's
' current answer backend name into a matching answer field. The order matters: answers are read
' only after the parent fallback, so questions inherited from the parent also get their answers
' cached.
Option Strict Off

Imports WeltaRia
Imports WeltaRia.PKLibrary.Common
Imports System.Math

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    Partial Private Class WindowInfo_PB8

#Region "Questions"

        'QuestionGroup #35 - Hardware - of window PB8 - SL

        'Question #36 - Hardware Type - of window PB8 - SL
        'Question #37 - Multi-Point Handle Type - of window PB8 - SL
        'Question #38 - Hinge Type - of window PB8 - SL
        'Question #40 - Finial Type (Ball-Bearing Hinges Only) - of window PB8 - SL
        'Question #41 - Hinges on Sidelite - of window PB8 - SL
        'Question #42 - Keyed Alike - of window PB8 - SL
        'Question #43 - Prep Wood Frame for Security Plate - of window PB8 - SL
        'Question #44 - Door Knocker - of window PB8 - SL
        'Question #45 - Door Knocker Quantity - of window PB8 - SL
        'Question #46 - Peep Site - of window PB8 - SL
        'Question #47 - Peep Location - of window PB8 - SL
        'Question #48 - Peep Quantity - of window PB8 - SL
        'Question #49 - Mail Slot - of window PB8 - SL
        'Question #50 - Bore Requirements - of window PB8 - SL
        'Question #52 - Bore Height - of window PB8 - SL
        'Question #54 - Prep Slab for Latch Plate - of window PB8 - SL
        'Question #55 - Custom Dummy Handle - of window PB8 - SL
        'Question #56 - Deadbolt diameter - of window PB8 - SL
        'Question #57 - Semi Active Panel Bore Requirements - of window PB8 - SL
        'Question #58 - Strike Option - of window PB8 - SL
        'Question #59 - Slab Prep for Door Closer/Panic Bar - of window PB8 - SL
        'Question #60 - Pull Bar Style - of window PB8 - SL
        'Question #61 - Pull Bar Length - of window PB8 - SL
        'Question #62 - Pull Bar Color - of window PB8 - SL
        'Question #129 - Level 40 Security Package - of window PB8 - SL
        'QuestionGroup #63 - Screen - of window PB8 - SL

        'Question #64 - Screen Option - of window PB8 - SL

        <JitInPKCachingAttribute()> _
        <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Private Sub InitQuestions5()
            ' Without a window there is nothing to resolve, so every Hardware question and answer
            ' field keeps its current value. The parent lookup is skipped too, because the parent
            ' is reached only through this same reference.
            If oWindow Is Nothing Then Exit Sub

            ' The group is fetched by its display name. The test that follows lets a window
            ' without a Hardware group skip the local assignments entirely and rely on the parent
            ' fallback below.
            Group35_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Group35_Hardware IsNot Nothing Then
                ' Each key is the exact question text as the window defines it. A question whose
                ' text no longer matches is not filled here and can only come from the parent
                ' lookup, which uses the same text.
                Q36_Hardware_HardwareType = Group35_Hardware.Questions.Item("Hardware Type")
                Q37_Hardware_MultiPointHandleType = Group35_Hardware.Questions.Item("Multi-Point Handle Type")
                Q38_Hardware_HingeType = Group35_Hardware.Questions.Item("Hinge Type")
                Q40_Hardware_FinialTypeBallBearingHingesOnly = Group35_Hardware.Questions.Item("Finial Type (Ball-Bearing Hinges Only)")
                Q41_Hardware_HingesonSidelite = Group35_Hardware.Questions.Item("Hinges on Sidelite")
                Q42_Hardware_KeyedAlike = Group35_Hardware.Questions.Item("Keyed Alike")
                Q43_Hardware_PrepWoodFrameforSecurityPlate = Group35_Hardware.Questions.Item("Prep Wood Frame for Security Plate")
                Q44_Hardware_DoorKnocker = Group35_Hardware.Questions.Item("Door Knocker")
                Q45_Hardware_DoorKnockerQuantity = Group35_Hardware.Questions.Item("Door Knocker Quantity")
                Q46_Hardware_PeepSite = Group35_Hardware.Questions.Item("Peep Site")
                Q47_Hardware_PeepLocation = Group35_Hardware.Questions.Item("Peep Location")
                Q48_Hardware_PeepQuantity = Group35_Hardware.Questions.Item("Peep Quantity")
                Q49_Hardware_MailSlot = Group35_Hardware.Questions.Item("Mail Slot")
                Q50_Hardware_BoreRequirements = Group35_Hardware.Questions.Item("Bore Requirements")
                Q52_Hardware_BoreHeight = Group35_Hardware.Questions.Item("Bore Height")
                Q54_Hardware_PrepSlabforLatchPlate = Group35_Hardware.Questions.Item("Prep Slab for Latch Plate")
                Q55_Hardware_CustomDummyHandle = Group35_Hardware.Questions.Item("Custom Dummy Handle")
                Q56_Hardware_Deadboltdiameter = Group35_Hardware.Questions.Item("Deadbolt diameter")
                Q57_Hardware_SemiActivePanelBoreRequirements = Group35_Hardware.Questions.Item("Semi Active Panel Bore Requirements")
                Q58_Hardware_StrikeOption = Group35_Hardware.Questions.Item("Strike Option")
                Q59_Hardware_SlabPrepforDoorCloserPanicBar = Group35_Hardware.Questions.Item("Slab Prep for Door Closer/Panic Bar")
                Q60_Hardware_PullBarStyle = Group35_Hardware.Questions.Item("Pull Bar Style")
                Q61_Hardware_PullBarLength = Group35_Hardware.Questions.Item("Pull Bar Length")
                Q62_Hardware_PullBarColor = Group35_Hardware.Questions.Item("Pull Bar Color")
                Q129_Hardware_Level40SecurityPackage = Group35_Hardware.Questions.Item("Level 40 Security Package")
            End If
            ' The parent is consulted only for fields that are still Nothing, so a question found
            ' on this window wins over the parent's copy. For example, if this window's Hardware
            ' group has Hinge Type but not Peep Site, Q38 keeps the local question and only Q46 is
            ' searched for on the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                ' This one variable is passed to every parent lookup below and is never read
                ' afterwards in this method. Only the question argument of each call matters here.
                Dim foundGroup As WeltaRia.QuestionGroup = Nothing
                If Q36_Hardware_HardwareType Is Nothing Then
                    ' The group and question names mirror the local lookup above. The question
                    ' field itself is handed to the call, so a match can be written straight into
                    ' the field that the answer step reads.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", foundGroup, Q36_Hardware_HardwareType)
                End If
                If Q37_Hardware_MultiPointHandleType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Multi-Point Handle Type", foundGroup, Q37_Hardware_MultiPointHandleType)
                End If
                If Q38_Hardware_HingeType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", foundGroup, Q38_Hardware_HingeType)
                End If
                If Q40_Hardware_FinialTypeBallBearingHingesOnly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Finial Type (Ball-Bearing Hinges Only)", foundGroup, Q40_Hardware_FinialTypeBallBearingHingesOnly)
                End If
                If Q41_Hardware_HingesonSidelite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinges on Sidelite", foundGroup, Q41_Hardware_HingesonSidelite)
                End If
                If Q42_Hardware_KeyedAlike Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", foundGroup, Q42_Hardware_KeyedAlike)
                End If
                If Q43_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Prep Wood Frame for Security Plate", foundGroup, Q43_Hardware_PrepWoodFrameforSecurityPlate)
                End If
                If Q44_Hardware_DoorKnocker Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", foundGroup, Q44_Hardware_DoorKnocker)
                End If
                If Q45_Hardware_DoorKnockerQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker Quantity", foundGroup, Q45_Hardware_DoorKnockerQuantity)
                End If
                If Q46_Hardware_PeepSite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", foundGroup, Q46_Hardware_PeepSite)
                End If
                If Q47_Hardware_PeepLocation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Location", foundGroup, Q47_Hardware_PeepLocation)
                End If
                If Q48_Hardware_PeepQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Quantity", foundGroup, Q48_Hardware_PeepQuantity)
                End If
                If Q49_Hardware_MailSlot Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", foundGroup, Q49_Hardware_MailSlot)
                End If
                If Q50_Hardware_BoreRequirements Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", foundGroup, Q50_Hardware_BoreRequirements)
                End If
                If Q52_Hardware_BoreHeight Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Height", foundGroup, Q52_Hardware_BoreHeight)
                End If
                If Q54_Hardware_PrepSlabforLatchPlate Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Prep Slab for Latch Plate", foundGroup, Q54_Hardware_PrepSlabforLatchPlate)
                End If
                If Q55_Hardware_CustomDummyHandle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Custom Dummy Handle", foundGroup, Q55_Hardware_CustomDummyHandle)
                End If
                If Q56_Hardware_Deadboltdiameter Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Deadbolt diameter", foundGroup, Q56_Hardware_Deadboltdiameter)
                End If
                If Q57_Hardware_SemiActivePanelBoreRequirements Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Semi Active Panel Bore Requirements", foundGroup, Q57_Hardware_SemiActivePanelBoreRequirements)
                End If
                If Q58_Hardware_StrikeOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Strike Option", foundGroup, Q58_Hardware_StrikeOption)
                End If
                If Q59_Hardware_SlabPrepforDoorCloserPanicBar Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Slab Prep for Door Closer/Panic Bar", foundGroup, Q59_Hardware_SlabPrepforDoorCloserPanicBar)
                End If
                If Q60_Hardware_PullBarStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Style", foundGroup, Q60_Hardware_PullBarStyle)
                End If
                If Q61_Hardware_PullBarLength Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Length", foundGroup, Q61_Hardware_PullBarLength)
                End If
                If Q62_Hardware_PullBarColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Color", foundGroup, Q62_Hardware_PullBarColor)
                End If
                ' The last Hardware question follows the same pattern. Adding a question to this
                ' group needs three edits: an assignment in the local block, a fallback here and
                ' an answer copy below. Without all three, it is resolved only in part.
                If Q129_Hardware_Level40SecurityPackage Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", foundGroup, Q129_Hardware_Level40SecurityPackage)
                End If
            End If
            ' Each copy is guarded, so an unresolved question leaves its answer field with
            ' whatever value it already held instead of clearing it. If neither the window nor its
            ' parent has the Hardware group, no answer field in this block changes.
            If Q36_Hardware_HardwareType IsNot Nothing Then
                QV36_Hardware_HardwareTypeAnswer = Q36_Hardware_HardwareType.CurrentAnswerBackendName
            End If
            If Q37_Hardware_MultiPointHandleType IsNot Nothing Then
                QV37_Hardware_MultiPointHandleTypeAnswer = Q37_Hardware_MultiPointHandleType.CurrentAnswerBackendName
            End If
            If Q38_Hardware_HingeType IsNot Nothing Then
                QV38_Hardware_HingeTypeAnswer = Q38_Hardware_HingeType.CurrentAnswerBackendName
            End If
            If Q40_Hardware_FinialTypeBallBearingHingesOnly IsNot Nothing Then
                QV40_Hardware_FinialTypeBallBearingHingesOnlyAnswer = Q40_Hardware_FinialTypeBallBearingHingesOnly.CurrentAnswerBackendName
            End If
            If Q41_Hardware_HingesonSidelite IsNot Nothing Then
                QV41_Hardware_HingesonSideliteAnswer = Q41_Hardware_HingesonSidelite.CurrentAnswerBackendName
            End If
            If Q42_Hardware_KeyedAlike IsNot Nothing Then
                QV42_Hardware_KeyedAlikeAnswer = Q42_Hardware_KeyedAlike.CurrentAnswerBackendName
            End If
            If Q43_Hardware_PrepWoodFrameforSecurityPlate IsNot Nothing Then
                QV43_Hardware_PrepWoodFrameforSecurityPlateAnswer = Q43_Hardware_PrepWoodFrameforSecurityPlate.CurrentAnswerBackendName
            End If
            If Q44_Hardware_DoorKnocker IsNot Nothing Then
                QV44_Hardware_DoorKnockerAnswer = Q44_Hardware_DoorKnocker.CurrentAnswerBackendName
            End If
            If Q45_Hardware_DoorKnockerQuantity IsNot Nothing Then
                QV45_Hardware_DoorKnockerQuantityAnswer = Q45_Hardware_DoorKnockerQuantity.CurrentAnswerBackendName
            End If
            If Q46_Hardware_PeepSite IsNot Nothing Then
                QV46_Hardware_PeepSiteAnswer = Q46_Hardware_PeepSite.CurrentAnswerBackendName
            End If
            If Q47_Hardware_PeepLocation IsNot Nothing Then
                QV47_Hardware_PeepLocationAnswer = Q47_Hardware_PeepLocation.CurrentAnswerBackendName
            End If
            If Q48_Hardware_PeepQuantity IsNot Nothing Then
                QV48_Hardware_PeepQuantityAnswer = Q48_Hardware_PeepQuantity.CurrentAnswerBackendName
            End If
            If Q49_Hardware_MailSlot IsNot Nothing Then
                QV49_Hardware_MailSlotAnswer = Q49_Hardware_MailSlot.CurrentAnswerBackendName
            End If
            If Q50_Hardware_BoreRequirements IsNot Nothing Then
                QV50_Hardware_BoreRequirementsAnswer = Q50_Hardware_BoreRequirements.CurrentAnswerBackendName
            End If
            If Q52_Hardware_BoreHeight IsNot Nothing Then
                QV52_Hardware_BoreHeightAnswer = Q52_Hardware_BoreHeight.CurrentAnswerBackendName
            End If
            If Q54_Hardware_PrepSlabforLatchPlate IsNot Nothing Then
                QV54_Hardware_PrepSlabforLatchPlateAnswer = Q54_Hardware_PrepSlabforLatchPlate.CurrentAnswerBackendName
            End If
            If Q55_Hardware_CustomDummyHandle IsNot Nothing Then
                QV55_Hardware_CustomDummyHandleAnswer = Q55_Hardware_CustomDummyHandle.CurrentAnswerBackendName
            End If
            If Q56_Hardware_Deadboltdiameter IsNot Nothing Then
                QV56_Hardware_DeadboltdiameterAnswer = Q56_Hardware_Deadboltdiameter.CurrentAnswerBackendName
            End If
            If Q57_Hardware_SemiActivePanelBoreRequirements IsNot Nothing Then
                QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = Q57_Hardware_SemiActivePanelBoreRequirements.CurrentAnswerBackendName
            End If
            If Q58_Hardware_StrikeOption IsNot Nothing Then
                QV58_Hardware_StrikeOptionAnswer = Q58_Hardware_StrikeOption.CurrentAnswerBackendName
            End If
            If Q59_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing Then
                QV59_Hardware_SlabPrepforDoorCloserPanicBarAnswer = Q59_Hardware_SlabPrepforDoorCloserPanicBar.CurrentAnswerBackendName
            End If
            If Q60_Hardware_PullBarStyle IsNot Nothing Then
                QV60_Hardware_PullBarStyleAnswer = Q60_Hardware_PullBarStyle.CurrentAnswerBackendName
            End If
            If Q61_Hardware_PullBarLength IsNot Nothing Then
                QV61_Hardware_PullBarLengthAnswer = Q61_Hardware_PullBarLength.CurrentAnswerBackendName
            End If
            If Q62_Hardware_PullBarColor IsNot Nothing Then
                QV62_Hardware_PullBarColorAnswer = Q62_Hardware_PullBarColor.CurrentAnswerBackendName
            End If
            ' This takes a snapshot of the answer at the time of the call. If the answer changes
            ' later, the field keeps the old backend name until this method runs again.
            If Q129_Hardware_Level40SecurityPackage IsNot Nothing Then
                QV129_Hardware_Level40SecurityPackageAnswer = Q129_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Applies the same three steps as the Hardware initializer to the single Screen question:
        ''' look it up on the own window, fall back to the parent, then copy the answer.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Private Sub InitQuestions6()
            ' As in the Hardware initializer, a missing window leaves the Screen question and
            ' answer fields unchanged and skips the parent lookup.
            If oWindow Is Nothing Then Exit Sub

            ' If this window has no Screen group, Q64 is not reassigned here. A value left by an
            ' earlier call then survives unless the parent lookup below replaces it.
            Group63_Screen = oWindow.QuestionGroups.Item("Screen")
            If Group63_Screen IsNot Nothing Then
                Q64_Screen_ScreenOption = Group63_Screen.Questions.Item("Screen Option")
            End If
            ' The parent is asked only when the local group did not already yield Screen Option,
            ' so a locally defined question takes priority.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim foundGroup As WeltaRia.QuestionGroup = Nothing
                If Q64_Screen_ScreenOption Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", foundGroup, Q64_Screen_ScreenOption)
                End If
            End If
            ' The answer is cached only when a question was resolved from either source. Otherwise
            ' QV64 keeps its previous value rather than being reset.
            If Q64_Screen_ScreenOption IsNot Nothing Then
                QV64_Screen_ScreenOptionAnswer = Q64_Screen_ScreenOption.CurrentAnswerBackendName
            End If
        End Sub
#End Region

    End Class
End Class
