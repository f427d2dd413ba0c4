' Checks door hardware boring choices against the door's slab width and glass size, and records
' each problem as a Limitations object added to the common object's LimitationErrors list, which
' the adding code casts to ArrayList. The public routine walks every window of the common object
' and turns text answers, such as call width and glass size, into numbers. It then tests each
' offered boring configuration for collision with the glass frame, copies answer visibility onto
' the semi-active panel question, and raises reject, warning or critical limitations. A second
' routine flags one moulding and backset pairing. The remaining private helpers each read a single
' window: one decides from the parts search state whether limitation checks apply, one derives a
' slab height category and slab type to query attribute rows, and one gathers bore parameters into
' a start position.
Imports ZALDETIA.CommonLibrary


Partial Public Class CalcLimitations
    Inherits GeneratedScript_CalcLimitations


    ''' <summary>
    ''' Runs the boring checks on each window in turn. Limitations added for a window stay in
    ''' LimitationErrors even if a later step for that window throws, because the Catch only ends
    ''' work on the current window and the loop moves on. The width and glass arithmetic and the
    ''' collision tests run for any window that passes the product type and Bore Requirements
    ''' guards, whatever its hardware type. The BORED test gates only the reject block.
    ''' </summary>
    Public Sub BoringRestriction(ByVal oCommon As VSACommon)
        For Each w As Window In oCommon.Windows
            Try
                If Not w Is Nothing Then
                    ' The listed product types have empty Case bodies, so they fall out of the
                    ' Select and reach the checks. Any other product type hits Continue For and is
                    ' skipped.
                    Select Case w.ProductType
                        Case ProductTypes.ECD_AP_Door
                        Case ProductTypes.ECD_Door_SlidingClosetDoors
                        Case ProductTypes.ECD_Specialty
                        Case ProductTypes.Pella_EnhancedCustomDoor
                        Case ProductTypes.Pella_SpecialtyProduct
                        Case ProductTypes.PGT_Aluminum_CGD
                        Case Else
                            Continue For
                    End Select
                    ' Without a hardware group, or a "Bore Requirements" question inside it, the
                    ' window gets no boring checks at all.
                    If Not w.QuestionGroups.Item(qgHARDWARE) Is Nothing Then
                        If Not w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Requirements") Is Nothing Then

                            Dim iBoreHeight, iBoreHeightOther, iBoreBackset As Double
                            Dim iBoreRequirement As Single
                            Dim qHardwareType, qBoreHeight, qBoreHeightOther, qBoreBackset, qBoreConfiguration, qSemiActiveBoreConfiguration As Question
                            qHardwareType = w.QuestionGroups.Item(qgHARDWARE).Questions.Item(qHARDWARE__HARDWARE_TYPE)
                            qBoreHeight = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Height")
                            qBoreHeightOther = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Custom Bore Height")
                            qBoreBackset = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Backset")
                            qBoreConfiguration = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Requirements")

                            If Not qHardwareType Is Nothing Then
                                ' The text is upper-cased before the test, so "Bored" or "bored"
                                ' also passes.
                                If qHardwareType.CurrentStringValue.ToUpper.ToUpper.Contains("BORED") Then
                                    ' VB gives AndAlso higher precedence than Or, so this reads as
                                    ' (standard height answered) Or (custom height above zero).
                                    ' Each side is null-guarded by its own AndAlso, so the
                                    ' non-short-circuit Or does not dereference a missing
                                    ' question.
                                    If Not qBoreHeight Is Nothing AndAlso qBoreHeight.CurrentStringValue.ToUpper <> "UNANSWERED" Or (Not qBoreHeightOther Is Nothing AndAlso qBoreHeightOther.CurrentFloatValue > 0) Then

                                        If Not qBoreBackset Is Nothing AndAlso qBoreBackset.CurrentStringValue.ToUpper <> "UNANSWERED" Then
                                            ' A hidden Bore Requirements question, combined with
                                            ' answered height and backset, is the only condition
                                            ' that raises the reject. No configuration comparison
                                            ' is done here.
                                            If Not qBoreConfiguration Is Nothing AndAlso qBoreConfiguration.Visible = False Then
                                                Dim oLimitation As New Limitations()
                                                oLimitation.Location = "Boring"
                                                oLimitation.LimitationLevel = LimitationLevels.Reject
                                                oLimitation.LimitationType = LimitationTypes.Product
                                                oLimitation.ReferenceToSource = qBoreBackset
                                                ' In debug mode both a French and an English
                                                ' limitation are added, each pointing at the backset
                                                ' question, whatever the language setting.
                                                If w.ParentCommon.DebugMode Then
                                                    oLimitation.Message = "Aucune configuration de perçage n'existe pour le type de panneau, la grandeur de panneau, " & _
                                                        "la grandeur de verre, ou l'écartement de perçage choisi.  Veuillez rectifier en effectuant une des actions suivantes: " & _
                                                        "choisir un panneau plus grand, choisir un panneau uni, changer la hauteur de perçage, ou choisir un écartement étroit."
                                                    CType(w.ParentCommon.LimitationErrors, System.Collections.ArrayList).Add(oLimitation)

                                                    oLimitation = New Limitations()
                                                    oLimitation.Location = "Boring"
                                                    oLimitation.LimitationLevel = LimitationLevels.Reject
                                                    oLimitation.LimitationType = LimitationTypes.Product
                                                    oLimitation.ReferenceToSource = qBoreBackset
                                                    oLimitation.Message = "No boring configurations exist for the chosen slab type, slab size, glass size, and backset.  Please rectify " & _
                                                        "by doing any of the following: selecting a larger slab, selecting a flush slab, selecting a smaller glass size, changing the boring height, " & _
                                                        "or selecting a narrow backset."
                                                    CType(w.ParentCommon.LimitationErrors, System.Collections.ArrayList).Add(oLimitation)
                                                Else

                                                    ' The English check runs second, so if both language
                                                    ' tests return true the English text wins. If
                                                    ' neither returns true, the message is left unset.
                                                    If Not oCommon Is Nothing Then
                                                        If CommonConstants.TranslateToFrench(oCommon) Then
                                                            oLimitation.Message = "Aucune configuration de perçage existe pour le type de panneau, la grandeur de panneau, " & _
                                                                "la grandeur de verre, ou l'écartement de perçage choisi.  Veuillez rectifier en effectuant une des actions suivantes: " & _
                                                                "choisir un panneau plus grand, choisir un panneau uni, changer la hauteur de perçage, ou choisir un écartement étroit."
                                                        End If
                                                        If CommonConstants.TranslateToEnglish(oCommon) Then
                                                            oLimitation.Message = "No boring configurations exist for the chosen slab type, slab size, glass size, and backset.  Please rectify " & _
                                                                "by doing any of the following: selecting a larger slab, selecting a flush slab, selecting a smaller glass size, changing the boring height, " & _
                                                                "or selecting a narrow backset."
                                                        End If
                                                    End If

                                                    CType(oCommon.LimitationErrors, System.Collections.ArrayList).Add(oLimitation)
                                                    ' The reference is reassigned after the Add. In the
                                                    ' non-debug path the reject therefore points at the
                                                    ' glass size question rather than the backset
                                                    ' question.
                                                    oLimitation.ReferenceToSource = w.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELGLASSSIZE)
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                            ' Only the first two characters of the call width backend name are
                            ' parsed. For example, a name starting "36" gives 36, and after the
                            ' 0.25 deduction iWidth is 35.75. Val yields 0 when those characters
                            ' are not numeric.
                            Dim psize As String = w.Dimensions.Item("Call Width").CurrentAnswer.BackendName
                            Dim iWidth As Double = Val(Left(psize, 2))
                            iWidth = iWidth - 0.25 'veto manifest
                            Dim iDiameter, pValueWithFrame As Double


                            Dim qDoorPanel As QuestionGroup = w.QuestionGroups.Item(qgDOORPANEL)
                            Dim qGlass As Question = qDoorPanel.Questions.Item(qDOORPANELGLASSSIZE)
                            Dim sGlass As String = qGlass.CurrentAnswer.ToString()
                            ' The suffix order matters because both Replace forms are
                            ' case-sensitive and match substrings. " Left Arch" and " Left/Right
                            ' Arch" must go before " Left/Right", " Right" and " Left", or
                            ' fragments like "/Right Arch" would remain. The same holds for the
                            ' longer " Half Moon" phrases before " Half Moon". The goal is to
                            ' leave a bare "W x H" text.
                            sGlass = Replace(sGlass, " Round Top", "").Replace(" With Top Flower", "").Replace(" Left Arch", "").Replace(" Left/Right Arch", "").Replace(" Right Arch", "").Replace(" Left/Right", "").Replace(" Right", "").Replace(" Left", "").Replace(" - OVAL", "")
                            sGlass = Replace(sGlass, " Half moon triple glazed", "").Replace(" Half Moon Beveled", "").Replace(" Half Moon", "").Replace(" Camber Top", "").Replace(" Scroll Top", "").Replace(" Extended Arch", "")
                            ' The part before " x " becomes iDiameter, with a mixed fraction
                            ' handled as whole plus numerator over denominator. For example, "22
                            ' 1/2 x 64" splits to "22" and "1/2", giving 22.5, while "7 x 18"
                            ' gives 7.
                            If sGlass.Contains(" x ") Then
                                Dim s() As String = Split(sGlass, " x ")
                                Dim a() As String = Split((s(0).Trim), " ")
                                If UBound(a) = 0 Then
                                    iDiameter = Val(a(0))
                                End If
                                If UBound(a) > 0 Then
                                    Dim b() As String = Split((a(1).Trim), "/")
                                    Dim sNumerator, sDenominator As String
                                    sNumerator = b(0)
                                    sDenominator = b(1)
                                    iDiameter = Val((a(0))) + Val((sNumerator)) / Val(sDenominator)
                                End If
                            End If
                            Dim qSteelSlabStyle As Question = qDoorPanel.Questions.Item(qDOORPANEL__STEEL_SLAB_STYLE)

                            iBoreRequirement = 0
                            ' The first branch applies to glass wider than 9 or to the three named
                            ' sizes. With iWidth 35.75 and glass width 22.5 it gives 17.875 -
                            ' 11.25 - 1 = 5.625. For "8 x 20" on a narrow steel slab it gives
                            ' 35.75 - (17.875 - 1.5 - 8 - 2) = 29.375. Any other slab style uses
                            ' 2.5 instead of 1.5, giving 30.375.
                            If (iDiameter > 9 Or sGlass = "7 x 18" Or sGlass = "7 1/2 x 18 1/2" Or sGlass = "8 x 42") Then
                                iBoreRequirement = (iWidth / 2) - (iDiameter / 2) - 1 '1 inch bewteena 7 X 18 window and the edge of the strike plate
                            ElseIf qSteelSlabStyle.CurrentAnswerBackendName.ToString.ToUpper.Contains("NARROW") Then
                                iBoreRequirement = iWidth - ((iWidth / 2) - 1.5 - iDiameter - 2)
                            Else
                                iBoreRequirement = iWidth - ((iWidth / 2) - 2.5 - iDiameter - 2)
                            End If
                            pValueWithFrame = 0
                            ' The glass height after " x " is parsed with the same mixed-fraction
                            ' rule, then 6.625 is added. "22 1/2 x 64" gives 70.625, and "7 1/2 x
                            ' 18 1/2" gives 25.125. Without " x " the value stays 0, so the height
                            ' comparisons below cannot pass for positive heights.
                            If sGlass.Contains(" x ") Then
                                Dim s() As String = Split(sGlass, " x ")
                                Dim b() As String = Split((s(1).Trim), " ")
                                If UBound(b) = 0 Then
                                    pValueWithFrame = Val(b(0))
                                End If
                                If UBound(b) > 0 Then
                                    Dim a() As String = Split((b(1).Trim), "/")
                                    Dim sNumerator, sDenominator As String
                                    sNumerator = a(0)
                                    sDenominator = a(1)
                                    pValueWithFrame = Val((b(0))) + Val((sNumerator)) / Val(sDenominator)
                                End If
                                pValueWithFrame += 5 + 1 + 0.625 '1 inch spacer on each side, 1 Inch circular sweep on middle vertical jamb 5/8 inch is from the bending
                            End If

                            ' The semi-active question may be absent. The visibility copy below is
                            ' skipped in that case.
                            qSemiActiveBoreConfiguration = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Semi Active Panel Bore Requirements")
                            Dim qHandleDiameterOther As Question = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Other Handle Diameter")
                            Dim qDeadBoltDiameter As Question = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter")
                            Dim qDeadBoltDiameterOther As Question = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Other Deadbolt Diameter")
                            Dim qCentertoCenterDistance As Question = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Center to Center distance (inches)")
                            Dim qHandleDiameter As Question = w.QuestionGroups.Item(qgHARDWARE).Questions.Item("Handle diameter")

                            ' These are set for every window before the answer loop.
                            ' iBoreHeightOther holds a handle diameter, not a height, in both
                            ' collision tests below.
                            iBoreHeight = 0
                            iBoreHeightOther = 2.125
                            iBoreBackset = 0
                            Dim bshow As Boolean = False
                            'set iBoreHeight
                            If Not qBoreHeight Is Nothing AndAlso Not qBoreHeight.CurrentAnswerBackendName Is Nothing Then
                                ' A standard or unanswered height, and also a missing question or
                                ' backend name, all give 45.875. Any other answer takes the custom
                                ' bore height's float value.
                                If qBoreHeight.CurrentAnswerBackendName.ToUpper.Contains("STANDARD") Or qBoreHeight.CurrentAnswerBackendName.ToUpper.Contains("UNANSWERED") Then
                                    iBoreHeight = 45.875
                                Else
                                    iBoreHeight = qBoreHeightOther.CurrentFloatValue
                                End If
                            Else
                                iBoreHeight = 45.875
                            End If
                            ' A backset answer containing neither "2 3/8" nor "2 3/4" leaves
                            ' iBoreBackset at 0. A missing question or backend name falls back to
                            ' 2.75.
                            If Not qBoreBackset Is Nothing AndAlso Not qBoreBackset.CurrentAnswerBackendName Is Nothing Then
                                If qBoreBackset.CurrentAnswerBackendName.ToUpper.Contains("2 3/8") Then
                                    iBoreBackset = 2.375
                                ElseIf qBoreBackset.CurrentAnswerBackendName.ToUpper.Contains("2 3/4") Then
                                    iBoreBackset = 2.75
                                End If
                            Else
                                iBoreBackset = 2.75
                            End If

                            Dim iCenter2Center As Double = 0
                            Dim iDeadBoltDiameter As Double = 0
                            Dim iBoringRegion As Double = 0


                            ' Every answer offered by Bore Requirements is tested, not just the
                            ' current one. A single colliding option is enough to set bshow, and
                            ' nothing in the loop clears it again.
                            For Each soptionanswer As Answer In qBoreConfiguration.Answers
                                ' The handle diameter is reset to 2.125 on each pass, so the
                                ' handle test always uses a radius of 1.0625.
                                iBoreHeightOther = 2.125
                                If soptionanswer.ToString.ToUpper.Contains("NO DEADBOLT") Then
                                ElseIf soptionanswer.ToString.ToUpper.Contains("1 1/2") Then
                                    ' For an answer labelled "1 1/2", the deadbolt diameter used
                                    ' is 1.625 and the center-to-center distance comes from the
                                    ' answer's float value.
                                    iDeadBoltDiameter = 1.625
                                    iCenter2Center = soptionanswer.FloatValue
                                ElseIf soptionanswer.ToString.ToUpper.Contains("2 1/8") Then
                                    iDeadBoltDiameter = 2.125
                                    iCenter2Center = soptionanswer.FloatValue
                                ElseIf soptionanswer.ToString.ToUpper.Contains("CUSTOM") Then
                                    iDeadBoltDiameter = 0
                                    iCenter2Center = 0
                                End If
                                ' The boring region is the bore height minus the center-to-center
                                ' distance minus the deadbolt radius. For example, 45.875 - 5.5 -
                                ' 1.0625 = 39.3125 with a 2 1/8 deadbolt and a 5.5 center
                                ' distance.
                                iBoringRegion = iBoreHeight - iCenter2Center - iDeadBoltDiameter / 2
                                ' A collision needs both a vertical overlap, where the region or
                                ' the bore height falls below the glass frame top, and a
                                ' horizontal reach, where radius plus backset exceeds
                                ' iBoreRequirement. With frame top 70.625, backset 2.75 and
                                ' requirement 5.625, the reach is 1.0625 + 2.75 = 3.8125, which is
                                ' not above 5.625, so no flag is raised.
                                If iBoringRegion < pValueWithFrame And iDeadBoltDiameter / 2 + iBoreBackset > iBoreRequirement Then
                                    'deadbold is colliding with slab
                                    bshow = True
                                ElseIf iBoreHeight < pValueWithFrame And iBoreHeightOther / 2 + iBoreBackset > iBoreRequirement Then
                                    'handle is colliding with slab
                                    bshow = True
                                End If
                                ' Semi-active answers whose label matches the primary answer,
                                ' ignoring case, take its Visible flag on every pass. The copy
                                ' does not depend on the collision result.
                                If Not qSemiActiveBoreConfiguration Is Nothing Then
                                    For Each s As Answer In qSemiActiveBoreConfiguration.Answers
                                        If s.ToString.ToUpper = soptionanswer.ToString.ToUpper Then s.Visible = soptionanswer.Visible
                                    Next
                                End If
                            Next soptionanswer
                            ' At most one warning is added per window, however many options
                            ' collided. Only the French test can replace the English text.
                            If bshow Then
                                Dim l As New Limitations
                                l.LimitationLevel = LimitationLevels.Warning
                                l.LimitationType = LimitationTypes.Product
                                l.Message = "The door glass size and the slab width selected reduces the number of boring option, please adjust if you would like a different boring."
                                If Not oCommon Is Nothing Then
                                    If CommonConstants.TranslateToFrench(oCommon) Then
                                        l.Message = "La dimension du verre et de la porte réduisent la quantité d'options de perçage, veuillez modifier votre commade pour avoir plus de choix."
                                    End If
                                End If
                                CType(oCommon.LimitationErrors, System.Collections.ArrayList).Add(l)
                                ' The reference is set after the Add, in the same way as the
                                ' reject above.
                                l.ReferenceToSource = w.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELGLASSSIZE)
                            End If

                            ' Only a current answer containing CUSTOM re-runs the collision test,
                            ' using the user's own diameters and distance.
                            If qBoreConfiguration.CurrentAnswerBackendName Is Nothing Then
                            ElseIf qBoreConfiguration.CurrentAnswerBackendName.ToUpper.Contains("CUSTOM") Then

                                ' Unlike most tests here, these Contains calls are not
                                ' upper-cased, so "other" in lower case would not match. Without a
                                ' match, the 2.125 set earlier stays.
                                If Not qHandleDiameter.CurrentAnswerBackendName Is Nothing Then
                                    If qHandleDiameter.CurrentAnswerBackendName.Contains("2 1/8") Then
                                        iBoreHeightOther = 2.125
                                    ElseIf qHandleDiameter.CurrentAnswerBackendName.Contains("Other") Then
                                        iBoreHeightOther = qHandleDiameterOther.CurrentFloatValue
                                    End If
                                End If

                                ' A float value of -1 means no distance was entered.
                                ' iCenter2Center then keeps the value left by the answer loop.
                                If qCentertoCenterDistance.CurrentFloatValue <> -1 Then
                                    iCenter2Center = qCentertoCenterDistance.CurrentFloatValue
                                End If

                                ' The deadbolt test here uses 1.5 for "1 1/2", while the answer
                                ' loop above uses 1.625 for the same label.
                                If Not qDeadBoltDiameter.CurrentAnswerBackendName Is Nothing Then
                                    If qDeadBoltDiameter.CurrentAnswerBackendName.Contains("1 1/2") Then
                                        iDeadBoltDiameter = 1.5
                                    ElseIf qDeadBoltDiameter.CurrentAnswerBackendName.Contains("2 1/8") Then
                                        iDeadBoltDiameter = 2.125
                                    ElseIf qDeadBoltDiameter.CurrentAnswerBackendName.Contains("None") Then
                                        iDeadBoltDiameter = 0
                                    ElseIf qDeadBoltDiameter.CurrentAnswerBackendName.Contains("Other") Then
                                        iDeadBoltDiameter = qDeadBoltDiameterOther.CurrentFloatValue
                                    End If
                                End If
                                iBoringRegion = iBoreHeight - iCenter2Center - iDeadBoltDiameter / 2
                                ' bshow is cleared so that a warning raised by the answer loop
                                ' does not also trigger the critical limitation below.
                                bshow = False
                                If iBoringRegion < pValueWithFrame And iDeadBoltDiameter / 2 + iBoreBackset > iBoreRequirement Then
                                    'deadbold is colliding with slab
                                    bshow = True
                                ElseIf iBoreHeight < pValueWithFrame And iBoreHeightOther / 2 + iBoreBackset > iBoreRequirement Then
                                    'handle is colliding with slab
                                    bshow = True
                                End If
                                ' This limitation is Critical, whereas the per-option result above
                                ' is only a Warning.
                                If bshow Then
                                    Dim l As New Limitations
                                    l.LimitationLevel = LimitationLevels.Critical
                                    l.LimitationType = LimitationTypes.Product
                                    l.Message = "The custom boring option is not compatible with your door configuration, please adjust."
                                    If Not oCommon Is Nothing Then
                                        If CommonConstants.TranslateToFrench(oCommon) Then
                                            l.Message = "La dimension de perçage sur mesure n'est pas compatible avec la configuration souhaitée, veuillez ajuster."
                                        End If
                                    End If
                                    CType(oCommon.LimitationErrors, System.Collections.ArrayList).Add(l)
                                    l.ReferenceToSource = w.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELGLASSSIZE)
                                End If
                            End If

                        End If
                    End If

                End If
            Catch ex As Exception

            End Try
        Next w
    End Sub

    ''' <summary>
    ''' For each window, adds a warning when the Frame group's moulding answer and the hardware
    ''' backset match one specific pairing. Windows missing either group, either question or either
    ''' backend name are skipped without error.
    ''' </summary>
    Private Sub ValidateStopper3backset(ByVal oCommon As ParadigmPlus.VSACommon)
        Dim w As Window
        Dim qgFrame, oQGHardware As QuestionGroup
        Dim qStopper, qBackset As Question
        If Not oCommon Is Nothing AndAlso Not oCommon.Windows Is Nothing Then
            For Each w In oCommon.Windows
                If Not w Is Nothing Then
                    qgFrame = w.QuestionGroups.Item("Frame")
                    oQGHardware = w.QuestionGroups.Item(qgHARDWARE)
                    If Not qgFrame Is Nothing AndAlso Not oQGHardware Is Nothing Then
                        qBackset = oQGHardware.Questions.Item("Bore Backset")
                        qStopper = qgFrame.Questions.Item("PVC Multipurpose moulding")
                        If Not qBackset Is Nothing AndAlso Not qStopper Is Nothing Then
                            Dim sBackset As String = oQGHardware.Questions.Item("Bore Backset").CurrentAnswerBackendName
                            Dim sStopper As String = qgFrame.Questions.Item("PVC Multipurpose moulding").CurrentAnswerBackendName
                            If Not sBackset Is Nothing AndAlso Not sStopper Is Nothing Then
                                ' Both comparisons are exact and case-sensitive. The doubled quote
                                ' in the literal is VB's escape, so the backset must read 2 3/8
                                ' followed by an inch mark.
                                If sStopper = "Two Steps PVC Installation moulding with WS guard" And sBackset = "2 3/8""" Then
                                    Dim l As New Limitations
                                    l.LimitationLevel = LimitationLevels.Warning
                                    l.LimitationType = LimitationTypes.Product
                                    l.Message = "The Two Steps PVC Installation moulding with WS guard AND the 2 3/8"" backset are selected, this may cause problems with certain hardware, it is STRONGLY recommended to change the stopper type to the PVC Installation Moulding with weatherstrip guard."
                                    If Not oCommon Is Nothing Then
                                        If CommonConstants.TranslateToFrench(oCommon) Then
                                            l.Message = "La Moulure d'installation à deux étages en PVC avec l'écartement de 2 3/8"" est sélectionnée. Il est fortement recommandé de sélectionner la Moulure Multifonctions en PVC afin d'éviter des problèmes d'interférences avec certaines quincailleries."
                                        End If
                                    End If
                                    ' As in the boring checks, the reference is attached after the
                                    ' limitation is added to the list.
                                    CType(oCommon.LimitationErrors, System.Collections.ArrayList).Add(l)
                                    l.ReferenceToSource = qgFrame.Questions.Item("PVC Multipurpose moulding")
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Validate Searchresults questions and parts selected
    ''' </summary>
    Private Function ValidatePartSearchResults(ByVal ow As Window) As Boolean

        ' Returns False for a Nothing window and True for any non-parts product. For a parts
        ' window, a visible Search Results question returns True only when it holds answers. When
        ' Search Results is hidden, the method returns False if Search Part has text, and True
        ' otherwise, including when Search Part is absent.
        Dim bchecklimitation As Boolean = False
        If Not ow Is Nothing Then
            If ow.ProductType = ProductTypes.Parts Then
                'in the case of part it will be checking only partsearh results
                If ow.QuestionGroups.Item(qgPARTS).Questions.Item("Search Results").Visible Then
                    ' The Answers collection is cast to ZALDETIAArrayList3, so it must be that type
                    ' or the cast throws.
                    If CType(ow.QuestionGroups.Item(qgPARTS).Questions.Item("Search Results").Answers, Global.ZALDETIA.CommonLibrary.ZALDETIAArrayList3).Count > 0 Then
                        'if there are serach results
                        bchecklimitation = True
                    Else
                        bchecklimitation = False
                    End If
                Else 'not visible
                    If Not ow.QuestionGroups.Item("Parts").Questions.Item("Search Part") Is Nothing Then
                        If ow.QuestionGroups.Item(qgPARTS).Questions.Item("Search Part").CurrentStringValue <> "" Then
                            bchecklimitation = False
                        Else
                            bchecklimitation = True
                        End If
                    Else
                        bchecklimitation = True
                    End If
                End If
            Else
                bchecklimitation = True
            End If
        End If
        Return bchecklimitation

    End Function

    ''' <summary>
    ''' Reads the panel height from the window's dimensions, then queries attribute rows matching
    ''' the slab type and height category. Nothing happens when the dimension is missing or its
    ''' value is not above zero.
    ''' </summary>
    Private Function ValidateSlabLockBlock(ByVal ow As Window) As Boolean

        Dim bchecklimitation As Boolean = False
        'Get the pansel height from the size
        If Not ow Is Nothing Then


            Dim PanelHeight As Single = 0
            If Not ow.Dimensions.Item("Panel Height") Is Nothing Then
                PanelHeight = ow.Dimensions.Item("Panel Height").Value
            End If
            If PanelHeight > 0 Then
                'ok get the parameters
                'From 0 to 79
                'From 79.01 to 83
                ' From 84 and higher
                Dim sSlapHeightCategory As String = ""
                ' Heights are bucketed by upper bound. For example, 78 goes to "79", 80 to "83",
                ' and 83.5 to "95", because anything above 83 lands in the last bucket.
                If PanelHeight > 0 And PanelHeight <= 79 Then
                    sSlapHeightCategory = "79"
                ElseIf PanelHeight > 79 And PanelHeight <= 83 Then
                    sSlapHeightCategory = "83"
                Else
                    sSlapHeightCategory = "95"
                End If
                'Slab material
                'Fiber Glass (smooth / textured) 
                'Steel
                Dim sSlabType As String = ""
                'Get from the metadata the unit
                sSlabType = GetQuestionCurrentStringValue(ow, qgUNITTYPE, qSLABMATERIAL, False, "").ToUpper
                ' STEEL is kept as is. Every other material gets " SMOOTH" or " TEXTURED"
                ' appended. An empty material therefore becomes " TEXTURED" or " SMOOTH", with the
                ' leading space.
                If sSlabType = "STEEL" Then
                ElseIf sSlabType <> "STEEL" Then
                    Dim sTexture As String = ""
                    sTexture = GetQuestionCurrentStringValue(ow, qgUNITTYPE, qUNITFIBERGLASSTEXTURE, False, "").ToUpper
                    If sTexture.Contains("SMOOTH") Then
                        sSlabType &= " SMOOTH"
                    Else
                        sSlabType &= " TEXTURED"
                    End If
                End If


                ' Single quotes in the slab type are doubled so they stay inside the SQL literal.
                ' The height category is one of three fixed values.
                Dim qr As String = "select attr3, attrvalue , flddesc from attributes " & _
                        "where attr1 = '" & sSlabType.Replace("'", "''") & "' and attr2 = '" & sSlapHeightCategory & "'"

                Dim dts As DataTable = Nothing
                FillAttributeDataset(qr, dts)

                ' return value from attributes
                Dim sAttributeHeight As Single = -1
                Dim sAttributeWidth As Single = -1
                Dim sAttributeDesc As Single = -1


                Dim sAttrStrippingHeigth As Single = 0
                Dim sAttrStrippingWidth As Single = 0
                Dim sAttrStrippingDesc As Single = 0


                ' The Nothing check covers the case where the fill helper leaves the table unset.
                If Not dts Is Nothing Then
                    For Each dr As DataRow In dts.Rows
                        If Not dr Is Nothing Then
                            ' Commas are replaced with dots because Val reads only a dot as the
                            ' decimal separator, so "2,5" becomes 2.5. Each row overwrites the
                            ' previous one, so the last row's values are the ones kept.
                            sAttrStrippingHeigth = Val(dr.Item(0).ToString.Replace(",", "."))
                            sAttrStrippingWidth = Val(dr.Item(1).ToString.Replace(",", "."))
                            sAttrStrippingDesc = Val(dr.Item(2).ToString.Replace(",", "."))
                        End If
                    Next
                End If

            End If

        End If

        Return bchecklimitation


    End Function

    ''' <summary>
    ''' Gathers the window's boring answers into locals, where -1 marks a value not read. Only an
    ''' UNANSWERED backend name, or a missing hardware group, clears bokparameters. A missing
    ''' question or current answer leaves the value at -1 without clearing it.
    ''' </summary>
    Private Sub ValidateSlabLockBlockGetDoorBoringRegion(ByVal oW As Window, ByRef startPosition As System.Drawing.PointF, ByRef Size As System.Drawing.PointF)
        Dim bokparameters As Boolean = True
        Dim iBoreCentertoCenter As Single = -1
        Dim iBoreBackset As Single = -1
        Dim iBoreConfiguration As Single = -1
        Dim iBoreHandleDiameter As Single = -1
        Dim iBoreDeadboltDiameter As Single = -1
        Dim iBoreHeight As Single = -1
        'boring parameters
        If Not oW.QuestionGroups.Item(qgHARDWARE) Is Nothing Then
            ' A CUSTOM answer takes the separate custom bore height question's value. Any other
            ' answered choice uses the answer's own float value.
            If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Height") Is Nothing AndAlso Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Height").CurrentAnswer Is Nothing Then
                If oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Height").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") Then
                    iBoreHeight = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Custom Bore Height").CurrentFloatValue
                ElseIf oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Height").CurrentAnswer.BackendName.ToUpper.Contains("UNANSWERED") Then
                    bokparameters = False
                Else
                    iBoreHeight = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Height").CurrentAnswer.FloatValue
                End If
            End If
            If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Backset") Is Nothing AndAlso Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Backset").CurrentAnswer Is Nothing Then
                If oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Backset").CurrentAnswer.BackendName.ToUpper.Contains("UNANSWERED") Then
                    bokparameters = False
                Else
                    iBoreBackset = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Backset").CurrentAnswer.FloatValue
                End If
            End If
            If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Requirements") Is Nothing AndAlso Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Requirements").CurrentAnswer Is Nothing Then
                If oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Requirements").CurrentAnswer.BackendName.ToUpper.Contains("UNANSWERED") Then
                    bokparameters = False
                Else
                    iBoreConfiguration = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Bore Requirements").CurrentAnswer.FloatValue
                End If
            End If
            ' When the semi-active question has an answer, its value replaces the one just read
            ' from Bore Requirements.
            If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Semi Active Panel Bore Requirements") Is Nothing AndAlso Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Semi Active Panel Bore Requirements").CurrentAnswer Is Nothing Then
                If oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Semi Active Panel Bore Requirements").CurrentAnswer.BackendName.ToUpper.Contains("UNANSWERED") Then
                    bokparameters = False
                Else
                    iBoreConfiguration = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Semi Active Panel Bore Requirements").CurrentAnswer.FloatValue
                End If
            End If

            ' Handle and deadbolt diameters follow the same rule: CUSTOM reads the matching
            ' "Other" question, UNANSWERED clears the flag, and anything else uses the answer's
            ' float value.
            If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Handle diameter") Is Nothing AndAlso Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Handle diameter").CurrentAnswer Is Nothing Then
                If oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Handle diameter").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") Then
                    iBoreHandleDiameter = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Other Handle Diameter").CurrentFloatValue
                ElseIf oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Handle diameter").CurrentAnswer.BackendName.ToUpper.Contains("UNANSWERED") Then
                    bokparameters = False
                Else
                    iBoreHandleDiameter = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Handle diameter").CurrentAnswer.FloatValue
                End If
            End If
            If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter") Is Nothing AndAlso Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter").CurrentAnswer Is Nothing Then
                If oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") Then
                    iBoreDeadboltDiameter = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Other Deadbolt Diameter").CurrentFloatValue
                ElseIf oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter").CurrentAnswer.BackendName.ToUpper.Contains("UNANSWERED") Then
                    bokparameters = False
                Else
                    iBoreDeadboltDiameter = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter").CurrentAnswer.FloatValue
                End If
            End If
            If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter") Is Nothing AndAlso Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter").CurrentAnswer Is Nothing Then
                If oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") Then
                    iBoreDeadboltDiameter = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Other Deadbolt Diameter").CurrentFloatValue
                ElseIf oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter").CurrentAnswer.BackendName.ToUpper.Contains("UNANSWERED") Then
                    bokparameters = False
                Else
                    iBoreDeadboltDiameter = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Deadbolt diameter").CurrentAnswer.FloatValue
                End If
            End If
            ' The center-to-center question is checked in two nested steps. Only an UNANSWERED
            ' backend name clears the flag.
            If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Center to Center distance (inches)") Is Nothing Then
                If Not oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Center to Center distance (inches)").CurrentAnswer Is Nothing Then
                    If oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Center to Center distance (inches)").CurrentAnswer.BackendName.ToUpper.Contains("UNANSWERED") Then
                        bokparameters = False
                    Else
                        iBoreCentertoCenter = oW.QuestionGroups.Item(qgHARDWARE).Questions.Item("Center to Center distance (inches)").CurrentAnswer.FloatValue
                    End If
                End If
            End If
        Else
            bokparameters = False
        End If


        ' PointF is a structure passed ByRef, so this assignment reaches the caller. It happens
        ' only when no answer was UNANSWERED. If the Bore Height question was absent, the value
        ' written is -1.
        If bokparameters Then
            startPosition.Y = iBoreHeight
        End If

    End Sub

End Class
