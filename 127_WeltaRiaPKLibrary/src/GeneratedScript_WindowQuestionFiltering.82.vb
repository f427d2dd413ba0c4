' Reveals and unlocks the discount questions on a window and, when an internal-only answer is
' "Yes", the BOM costing questions too. Each change can be recorded in a QA script history. A
' single private method works through question fields on the WindowInfo_WNF it is given and skips
' any field that is Nothing. A history entry is written only while
' ParadigmPlusAppConfig.CanViewQAScriptHistory is true, tagged with a numeric id, a section name
' and a caption. The method only ever sets Visible to True and Locked to False, so it can widen
' what the user sees and edits but never narrow it.
Imports WeltaRia.CommonLibrary
Imports WeltaRia.ClassLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.[Interface]

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Auto-generated filtering code"

    ''' <summary>
    ''' Reads only winProps. Questions absent from this window are Nothing and are skipped, so the
    ''' method can run against windows that carry only some of these fields. Fields it does not
    ''' touch, or whose block is skipped, keep whatever Visible and Locked state they already had.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R84383(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Every member reached with a leading dot below is read from or written to winProps.
        ' .oWindow is the window object passed to each history call.
        With winProps
            ' The condition is the constant True, so the discount block runs on every call and has
            ' no state check of its own.
            If True Then
                ' Each field follows the same pattern: test for Nothing, show, unlock, then
                ' optionally log. The Nothing test must come first, because setting Visible on a
                ' missing field would raise a null reference error and stop the remaining fields
                ' from being processed.
                If Not (.Q448_Discounting_Booking Is Nothing) Then
                    .Q448_Discounting_Booking.Visible = True
                    .Q448_Discounting_Booking.Locked = False
                    ' The configuration flag is checked again for every field. History logging is
                    ' therefore all-or-nothing for a given call, unless the flag changes while the
                    ' method runs. For example, with the flag on and all three of Q448, Q449 and
                    ' Q450 present, three entries are added in order: 84382, 84384, 84385.
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        ' Arguments are the history id, the section label, the user-facing
                        ' caption, two empty strings and the Updated action. The caption
                        ' distinguishes the dollar and percent versions of a discount that share
                        ' the same section.
                        SharedLibrary.AddQAScriptHistory(84382, "Discounting", "Booking ($)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                ' Q448 and Q449 share the name Discounting_Booking and differ only by Q number.
                ' The captions "Booking ($)" and "Booking (%)" are what tell the two entries apart
                ' in history.
                If Not (.Q449_Discounting_Booking Is Nothing) Then
                    .Q449_Discounting_Booking.Visible = True
                    .Q449_Discounting_Booking.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84384, "Discounting", "Booking (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q450_Discounting_Flyer Is Nothing) Then
                    .Q450_Discounting_Flyer.Visible = True
                    .Q450_Discounting_Flyer.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84385, "Discounting", "Flyer ($)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q451_Discounting_Flyer Is Nothing) Then
                    .Q451_Discounting_Flyer.Visible = True
                    .Q451_Discounting_Flyer.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84386, "Discounting", "Flyer (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q452_Discounting_LowE Is Nothing) Then
                    .Q452_Discounting_LowE.Visible = True
                    .Q452_Discounting_LowE.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84387, "Discounting", "LowE ($)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q453_Discounting_LowE Is Nothing) Then
                    .Q453_Discounting_LowE.Visible = True
                    .Q453_Discounting_LowE.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84388, "Discounting", "LowE (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q454_Discounting_Other Is Nothing) Then
                    .Q454_Discounting_Other.Visible = True
                    .Q454_Discounting_Other.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84389, "Discounting", "Other ($)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q455_Discounting_Other Is Nothing) Then
                    .Q455_Discounting_Other.Visible = True
                    .Q455_Discounting_Other.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84390, "Discounting", "Other (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q456_Discounting_OtherdiscountName Is Nothing) Then
                    .Q456_Discounting_OtherdiscountName.Visible = True
                    .Q456_Discounting_OtherdiscountName.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84391, "Discounting", "Other discount Name", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q457_Discounting_Projects Is Nothing) Then
                    .Q457_Discounting_Projects.Visible = True
                    .Q457_Discounting_Projects.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84392, "Discounting", "Projects ($)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q458_Discounting_Projects Is Nothing) Then
                    .Q458_Discounting_Projects.Visible = True
                    .Q458_Discounting_Projects.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84393, "Discounting", "Projects (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q459_Discounting_PromotionalDiscount Is Nothing) Then
                    .Q459_Discounting_PromotionalDiscount.Visible = True
                    .Q459_Discounting_PromotionalDiscount.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84394, "Discounting", "Promotional Discount ($)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q460_Discounting_PromotionalDiscount Is Nothing) Then
                    .Q460_Discounting_PromotionalDiscount.Visible = True
                    .Q460_Discounting_PromotionalDiscount.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84395, "Discounting", "Promotional Discount (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q461_Discounting_Showroom Is Nothing) Then
                    .Q461_Discounting_Showroom.Visible = True
                    .Q461_Discounting_Showroom.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84396, "Discounting", "Showroom ($)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                If Not (.Q462_Discounting_Showroom Is Nothing) Then
                    .Q462_Discounting_Showroom.Visible = True
                    .Q462_Discounting_Showroom.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84397, "Discounting", "Showroom (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                ' Volume Rebate has only a percent field here, with no dollar counterpart. That is
                ' unlike the paired discounts above it.
                If Not (.Q463_Discounting_VolumeRebate Is Nothing) Then
                    .Q463_Discounting_VolumeRebate.Visible = True
                    .Q463_Discounting_VolumeRebate.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84398, "Discounting", "Volume Rebate (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                ' The logged caption is the literal string passed here, not something derived from
                ' the field name. A field and its history caption can therefore read differently.
                If Not (.Q464_Discounting_RonaAdditionalDiscount Is Nothing) Then
                    .Q464_Discounting_RonaAdditionalDiscount.Visible = True
                    .Q464_Discounting_RonaAdditionalDiscount.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84400, "Discounting", "Syvalix Additional Discount (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                ' Pickup Discount, like Volume Rebate, has a single percent field.
                If Not (.Q465_Discounting_PickupDiscount Is Nothing) Then
                    .Q465_Discounting_PickupDiscount.Visible = True
                    .Q465_Discounting_PickupDiscount.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(84401, "Discounting", "Pickup Discount (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

                ' Only Visible is set for this field. Its Locked state is left as it was, so a
                ' field that was locked before the call stays locked but becomes visible.
                If Not (.Q466_Discounting_Generaldiscount Is Nothing) Then
                    .Q466_Discounting_Generaldiscount.Visible = True
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        ' 84399 sits between the Volume Rebate and Syvalix ids, even though this
                        ' field is processed last.
                        SharedLibrary.AddQAScriptHistory(84399, "Discounting", "General discount (%)", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

            End If

            ' The BOM costing block depends on an exact string match with "Yes". Any other answer
            ' skips all four fields below, leaving their existing visibility and lock state
            ' untouched. The history ids here come from a separate range from the discount ids.
            If .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
                ' The same Nothing check, show and unlock sequence as the discount fields applies
                ' here. Each BOM field is handled independently, so a missing Q468 does not stop
                ' Q469 to Q471 from being revealed.
                If Not (.Q468_BOMCosting_BOMAdditionalLabourValue Is Nothing) Then
                    .Q468_BOMCosting_BOMAdditionalLabourValue.Visible = True
                    .Q468_BOMCosting_BOMAdditionalLabourValue.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(86700, "BOM Costing", "BOM Additional Labour Value", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If


                If Not (.Q469_BOMCosting_BOMAdditionalPaintValue Is Nothing) Then
                    .Q469_BOMCosting_BOMAdditionalPaintValue.Visible = True
                    .Q469_BOMCosting_BOMAdditionalPaintValue.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(86701, "BOM Costing", "BOM Additional Paint Value", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If


                If Not (.Q470_BOMCosting_BOMAdditionalPartsValue Is Nothing) Then
                    .Q470_BOMCosting_BOMAdditionalPartsValue.Visible = True
                    .Q470_BOMCosting_BOMAdditionalPartsValue.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(86702, "BOM Costing", "BOM Additional Parts Value", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If


                ' Service Value is the last field processed. With the answer "Yes", history
                ' enabled and all four BOM fields present, the entries added are 86700, 86701,
                ' 86702 and 86703, following the discount entries.
                If Not (.Q471_BOMCosting_BOMAdditionalServiceValue Is Nothing) Then
                    .Q471_BOMCosting_BOMAdditionalServiceValue.Visible = True
                    .Q471_BOMCosting_BOMAdditionalServiceValue.Locked = False
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(86703, "BOM Costing", "BOM Additional Service Value", "", SharedLibrary.QAHistoryActions.Updated, "", .oWindow)
                    End If
                End If

            End If

        End With
    End Sub

#End Region

End Class
