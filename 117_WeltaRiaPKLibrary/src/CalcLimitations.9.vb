' Runs a set of configuration checks on a VSACommon order. Each check walks its window sets or
' windows, reads question and dimension answers through the question groups and CSSharedFunctions,
' and adds a Limitations entry to oCommon.LimitationErrors for each case it finds. The messages
' are in English, or in French when TranslateToFrench or IsEnglishClient says so. Some checks stop
' at their first hit, while others add one entry per window or per set. Most of the checks wrap
' their scan in a Try with an empty Catch, so an exception ends that check quietly.
' ValidateCommodityOptions adds nothing and instead returns a Boolean result.
Partial Public Class CalcLimitations
    Inherits GeneratedScript_CalcLimitations

    ''' <summary>
    ''' Only window sets with more than one window are checked. The first hinge unit's sidelite
    ''' style only builds the message. Each later hinge unit whose upper-cased style is not yet in
    ''' the collected list adds one review-recommended limitation that carries that message. So a
    ''' set with styles A, A, B gives one limitation, and A, B, C gives two. The language here
    ''' follows IsEnglishClient, not TranslateToFrench.
    ''' </summary>
    Private Sub ValidateSideliteTypeOnUnit(ByVal oCommon As VSACommon)
        Dim slidingDoorName As String = ""
        Dim bIsEnglish As Boolean
        Dim strMessage As String = ""
        bIsEnglish = False
        bIsEnglish = CommonConstants.IsEnglishClient(oCommon, Nothing)

        For Each oWindowSet As Windowset In oCommon.WindowSets
            slidingDoorName = ""
            If oWindowSet.Windows.Count > 1 Then
                For Each oWindow As Window In oWindowSet.Windows
                    If oWindow.ProductType = ProductTypes.ptHinges Then
                        ' slidingDoorName collects the upper-cased sidelite style of every hinge
                        ' unit in the current window set, comma separated, and is cleared for
                        ' each set. Contains is a substring test, so a style that is part of
                        ' an earlier entry also counts as already seen.
                        If slidingDoorName.Contains(CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, "Direct Set Sidelite Options").ToUpper()) Then
                            ' A style already in the list skips both the message logic and the
                            ' append below, so a repeated style neither warns nor grows the list.
                            Continue For
                        Else
                            ' The list is empty only for the first hinge unit of a set, so the
                            ' message names that unit's displayed answer. strMessage is not
                            ' cleared between sets, but the first hinge unit of each set rewrites
                            ' it before any limitation of that set can use it.
                            If slidingDoorName = "" Then
                                If bIsEnglish Then
                                    strMessage = "You haven't set all your Sidelite Style to " + CSSharedFunctions.GetAnswerDisplayName(oWindow, qgUNITTYPE, "Direct Set Sidelite Options") + " on all units, please adjust."
                                Else

                                    strMessage = "Vous n'avez pas configuré tous vos latéraux en tant que " & CSSharedFunctions.GetAnswerDisplayName(oWindow, qgUNITTYPE, "Direct Set Sidelite Options") & ", veuillez ajuster."
                                End If
                            Else
                                ' A later, new style reuses the message built from the first unit,
                                ' and the limitation points at the current unit's Direct Set
                                ' Sidelite Options question.
                                Dim oLimitation As New Limitations
                                Dim oQuestion As Question = CSSharedFunctions.GetQuestion(oWindow, qgUNITTYPE, "Direct Set Sidelite Options")
                                oLimitation.ReferenceToSource = oQuestion
                                ' IsInternalOptionsEnabled decides whether the status shows on all
                                ' windows or only on the selected one.
                                If IsInternalOptionsEnabled(oWindow) Then
                                    oLimitation.LimitationLevel = LimitationLevels.llStatusAllWindows
                                Else
                                    oLimitation.LimitationLevel = LimitationLevels.llStatusOnlySelectedWindow
                                End If
                                oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                                oLimitation.Message = strMessage
                                oCommon.LimitationErrors.Add(oLimitation)
                            End If
                        End If
                        ' A comma separates entries, so the list grows as A, then A,B, then A,B,C.
                        If slidingDoorName.Length > 0 Then
                            slidingDoorName = slidingDoorName + ","
                        End If
                        slidingDoorName = slidingDoorName + CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, "Direct Set Sidelite Options").ToUpper()
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only window sets with more than one window and the pcMulticar4Panel configuration are
    ''' checked. Among hinge units whose sidelite option is the steel one, the first Hinges on
    ''' Sidelite answer becomes the reference, and any different answer marks the set. Each marked
    ''' set adds a single review-recommended limitation, and no limitation level is set here.
    ''' </summary>
    Private Sub ValidateHingesOnSidelite(ByVal oCommon As VSACommon)
        Dim bActionCont As Boolean
        Dim oWindowset As Windowset
        Dim oQuestion As Question
        Dim oWindow As Window
        Dim oQuestionGroup As QuestionGroup
        Dim slidingDoorName As String
        For Each oWindowset In oCommon.WindowSets
            bActionCont = False
            If oWindowset.Windows.Count > 1 Then
                oQuestion = Nothing
                If oWindowset.ProductConfiguration = ProductConfigurations.pcMulticar4Panel Then
                    slidingDoorName = ""
                    For Each oWindow In oWindowset.Windows
                        If oWindow.ProductType = ProductTypes.ptHinges Then
                            Dim currentSlidingDoorName As String = ""
                            oQuestionGroup = oWindow.QuestionGroups.Item(qgHARDWARE)
                            If Not oQuestionGroup Is Nothing Then
                                oQuestion = oQuestionGroup.Questions.Item("Hinges on Sidelite")
                                If Not oQuestion Is Nothing Then
                                    ' A question hidden by common logic (clHide) still counts, so
                                    ' its answer takes part in the comparison even when the user
                                    ' cannot see it.
                                    If oQuestion.Visible Or oQuestion.CommonLogicValue = CommonLogicValues.clHide Then
                                        currentSlidingDoorName = CSSharedFunctions.GetAnswerBackendName(oWindow, qgHARDWARE, "Hinges on Sidelite")
                                        Dim sidingDoorSize As String = ""
                                        sidingDoorSize = CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, "Operation / Venting")

                                        If CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, "Direct Set Sidelite Options") = "Steel Sidelite".ToUpper Then
                                            ' The first qualifying answer becomes the reference.
                                            ' For example, answers X, X, Y set bActionCont at the
                                            ' third unit, while X, X, X leave it False.
                                            If slidingDoorName = "" Then
                                                slidingDoorName = currentSlidingDoorName
                                            End If
                                            If slidingDoorName <> currentSlidingDoorName Then
                                                bActionCont = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Only one limitation is added per set, however many units differ from the
                    ' reference.
                    If bActionCont Then
                        Dim individualSLimitation As New Limitations
                        ' oQuestion holds the Hinges on Sidelite lookup from the last hinge unit
                        ' that had a hardware group, and its display name is used in the message.
                        individualSLimitation.Message = "Within any given configuration the " + oQuestion.DisplayName + " option is required to be the same for all products.  Please adjust accordingly."
                        If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                            individualSLimitation.Message = "Pour toute configuration, l'option " + oQuestion.DisplayName + " doit obligatoirement être la même pour tous les produits. Veuillez ajuster votre commande."
                        End If
                        individualSLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                        oCommon.LimitationErrors.Add(individualSLimitation)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans every window and stops at the first whose Swing Orientation answer contains OUT and
    ''' whose Operation / Venting answer contains PASSIVE or SEMI, with both answers upper-cased
    ''' first. That window adds one review-recommended warning shown on all windows, so each call
    ''' adds at most one such warning.
    ''' </summary>
    Private Sub WarnOutswingWarrantyAstragal(ByVal oCommon As VSACommon)
        Dim oWindow As Window
        Dim oQuestionGroup As QuestionGroup
        Dim oQuestionOperationVenting, oQuestionSwing As Question
        For Each oWindow In oCommon.Windows
            If Not oWindow Is Nothing Then
                oQuestionGroup = oWindow.QuestionGroups.Item(qgUNITTYPE)
                If Not oQuestionGroup Is Nothing Then
                    oQuestionOperationVenting = oQuestionGroup.Questions.Item("Operation / Venting")
                    oQuestionSwing = oQuestionGroup.Questions.Item("Swing Orientation")
                    ' And evaluates both sides, which is harmless here because each side only
                    ' tests for Nothing. The next line's answer checks then keep ToUpper from
                    ' running on a missing answer.
                    If Not oQuestionOperationVenting Is Nothing And Not oQuestionSwing Is Nothing Then
                        If Not oQuestionOperationVenting.CurrentAnswerBackendName Is Nothing And Not oQuestionSwing.CurrentAnswerBackendName Is Nothing Then
                            If (oQuestionSwing.CurrentAnswerBackendName.ToUpper.Contains("OUT")) Then
                                If (oQuestionOperationVenting.CurrentAnswerBackendName.ToUpper.Contains("PASSIVE") Or oQuestionOperationVenting.CurrentAnswerBackendName.ToUpper.Contains("SEMI")) Then
                                    Dim oLimitation As New Limitations
                                    oLimitation.LimitationLevel = LimitationLevels.llStatusAllWindows
                                    oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                                    oLimitation.Message = "Please note that there are no warranty on air or water infiltration on an outswing door with an astragal."
                                    If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                                        oLimitation.Message = "Veuillez noter qu'il n'y a aucune garantie sur les infiltrations d'air ou d'eau sur les portes ouvrant vers l'extérieur avec un astragal."
                                    End If
                                    oCommon.LimitationErrors.Add(oLimitation)
                                    oLimitation.ReferenceToSource = oQuestionSwing
                                    Return
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike the astragal check, this adds a warning for every window whose visible Frame Sill
    ''' Type answer is Handicapped, compared case-insensitively by upper-casing both sides. The
    ''' AndAlso chain stops at the first missing group, question or answer before reading further.
    ''' </summary>
    Private Sub WarnIFCommercialSill(ByVal oCommon As VSACommon)
        For Each oWindow As Window In oCommon.Windows
            If Not oWindow Is Nothing AndAlso
             Not oWindow.QuestionGroups.Item("Frame") Is Nothing AndAlso
             Not oWindow.QuestionGroups.Item("Frame").Questions.Item("Sill Type") Is Nothing AndAlso
       oWindow.QuestionGroups.Item("Frame").Questions.Item("Sill Type").Visible AndAlso
       oWindow.QuestionGroups.Item("Frame").Questions.Item("Sill Type").CurrentAnswerBackendName IsNot Nothing AndAlso oWindow.QuestionGroups.Item("Frame").Questions.Item("Sill Type").CurrentAnswerBackendName.ToUpper = "Handicapped".ToUpper Then
                Dim oLimitation As Limitations
                oLimitation = New Limitations
                oLimitation.LimitationLevel = LimitationLevels.llStatusAllWindows
                oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                oLimitation.Message = "Please note that there are no warranty on air or water infiltration on a commercial sill."
                If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                    oLimitation.Message = "Veuillez noter qu'il n'y a aucune garantie sur les infiltrations d'air ou d'eau sur les seuils commerciaux."
                End If
                oCommon.LimitationErrors.Add(oLimitation)
                ' The warning points at that window's Sill Type question, so a multi-window order
                ' can carry several of these entries.
                oLimitation.ReferenceToSource = oWindow.QuestionGroups.Item("Frame").Questions.Item("Sill Type")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the first window set's Overall Frame Width as the reference and adds an all-windows
    ''' warning for each set whose width differs. For example, widths 36, 36 and 48 give one
    ''' warning, which points at the third set's dimension.
    ''' </summary>
    Private Sub WarnDimensionDiffers(ByVal oCommon As VSACommon)
        Dim fOverallFrameWidth As Single = 0.0
        Dim fCompareValue As Single = 0.0
        Try
            ' If this lookup throws, for instance when the first set has no such dimension,
            ' control goes to the empty Catch and no warnings are added.
            fCompareValue = oCommon.WindowSets.Item(0).Dimensions.Item("Overall Frame Width").Value
            For Each oWs As Windowset In oCommon.WindowSets
                If Not oWs Is Nothing Then
                    ' A set without this dimension keeps the previous set's width in
                    ' fOverallFrameWidth, so it is compared using that carried-over value.
                    If Not oWs.Dimensions.Item("Overall Frame Width") Is Nothing Then
                        fOverallFrameWidth = oWs.Dimensions.Item("Overall Frame Width").Value
                    End If
                    ' The Single values are compared exactly, so widths that differ by any
                    ' fraction trigger the warning.
                    If fOverallFrameWidth <> fCompareValue Then
                        Dim oLimitation As New Limitations
                        oLimitation.LimitationLevel = LimitationLevels.llStatusAllWindows
                        oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                        oLimitation.Message = "Your units have different widths. Please adjust."
                        If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                            oLimitation.Message = "Vos unités ont des largeurs différentes. SVP ajuster votre commande."
                        End If
                        oCommon.LimitationErrors.Add(oLimitation)
                        oLimitation.ReferenceToSource = oWs.Dimensions.Item("Overall Frame Width")
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies to the listed door product types when the Call Height dimension reads below zero and
    ''' the hardware type is one of three multipoint answers. The warning states how far the handle
    ''' is lowered, worked out from Panel Height against the thresholds 79, 84 and 95. An exception
    ''' anywhere ends the whole scan silently.
    ''' </summary>
    Private Sub WarnMultipointCustomHeight(ByVal oCommon As VSACommon)
        Try
            For Each oW As Window In oCommon.Windows
                Select Case oW.ProductType
                    Case ProductTypes.ptPatioDoor, ProductTypes.ptPatioDoorInSwing, ProductTypes.ptFrenchDoor,
                        ProductTypes.ptFrenchDoorInSwingWithSidelights, ProductTypes.ptFoldingPatioDoor,
                        ProductTypes.ptInswingDoorWithSidelight
                        'Call Height
                        Dim fCallHeight As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(oW, "Call Height")
                        Dim fPanelHeight As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(oW, "Panel Height")
                        ' Only a negative Call Height goes on; zero or a positive value skips the
                        ' window.
                        If fCallHeight < 0 Then
                            Dim sHardwareType As String = (CSSharedFunctions.GetAnswerBackendName(oW, qgHARDWARE, qHARDWARE__HARDWARE_TYPE))
                            If CSSharedFunctions.GetAnswerBackendName(oW, qgHARDWARE, qHARDWARE__HARDWARE_TYPE) = "MULTIPOINT LOCK INSTALLED" _
                                OrElse CSSharedFunctions.GetAnswerBackendName(oW, qgHARDWARE, qHARDWARE__HARDWARE_TYPE) = "MULTIPOINT LOCK INSTALLED (ACTIVE ONLY)" _
                                OrElse CSSharedFunctions.GetAnswerBackendName(oW, qgHARDWARE, qHARDWARE__HARDWARE_TYPE) = "MP ACTIVE / DUMMY HANDLESET SEMI-ACTIVE" Then

                                Dim oLimitation As New Limitations
                                oLimitation.LimitationLevel = LimitationLevels.llStatusAllWindows
                                oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                                oLimitation.Message = "IMPORTANT: YOUR DOOR SLAB HAS BEEN CUT DOWN AT THE BOTTOM TO MEET YOUR CUSTOM HEIGHT REQUIREMENTS AND THEREFORE, YOUR HANDLE WILL BE LOWERED BY "
                                If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                                    oLimitation.Message = "IMPORTANT: VOTRE PANNEAU DE PORTE A ÉTÉ COUPÉ PAR LE BAS AFIN D'OBÉIR À VOS SPÉCIFICATIONS D'HAUTEUR PERSONNALISÉES ET AINSI, VOTRE POIGNÉE SERA RABAISSÉE DE "
                                End If

                                ' The number appended is the distance up to the next threshold. A
                                ' panel of 76 gives 3, 80 gives 4, 90 gives 5, and 76.5 gives 2.5.
                                ' A panel of 95 or more appends nothing, so the text ends at BY
                                ' followed by the quote.
                                If fPanelHeight < 79 Then
                                    oLimitation.Message &= (79 - fPanelHeight)
                                ElseIf fPanelHeight >= 79 AndAlso fPanelHeight < 84 Then
                                    oLimitation.Message &= (84 - fPanelHeight)
                                ElseIf fPanelHeight >= 84 AndAlso fPanelHeight < 95 Then
                                    oLimitation.Message &= (95 - fPanelHeight)
                                End If

                                ' A double-quote character follows the number appended above.
                                oLimitation.Message += ("""")

                                oCommon.LimitationErrors.Add(oLimitation)
                                ' The warning points at the hardware type question that matched.
                                oLimitation.ReferenceToSource = CSSharedFunctions.GetQuestion(oW, qgHARDWARE, qHARDWARE__HARDWARE_TYPE)
                            End If
                        End If
                End Select
            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Checks outswing windows only and stops at the first whose sill depth is greater than the
    ''' effective interior jamb depth. That window adds one all-windows warning that points at the
    ''' sill depth question.
    ''' </summary>
    Private Sub WarnOutswingSillWiderThanjamb(ByVal oCommon As VSACommon)
        Try
            For Each oWindow As Window In oCommon.Windows
                If Not oWindow Is Nothing Then
                    Dim unitType As QuestionGroup = oWindow.QuestionGroups.Item(qgUNITTYPE)
                    If unitType IsNot Nothing Then
                        ' String.Contains is case-sensitive, so only an answer that contains an
                        ' upper-case OUT qualifies.
                        If (CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, "Swing Orientation").Contains("OUT")) Then
                            Dim frameQuestion As QuestionGroup = oWindow.QuestionGroups.Item("Frame")
                            If Not frameQuestion Is Nothing Then
                                ' Reading CurrentFloatValue needs the Base Jamb Depth question to
                                ' exist. If it is missing, the reference throws and the empty
                                ' Catch ends the check for all remaining windows.
                                Dim baseJambDepth As Single = frameQuestion.Questions.Item("Base Jamb Depth").CurrentFloatValue
                                Dim jambDepth As Single = baseJambDepth
                                Dim sillDepth As Single = baseJambDepth
                                ' With the Other (Jamb Extension Included) jamb answer, the custom
                                ' total depth replaces the base depth. And evaluates both null
                                ' tests, and AndAlso then guards the answer read.
                                If Not frameQuestion.Questions.Item(qCUSTOMJAMBDEPTH) Is Nothing And Not frameQuestion.Questions.Item(qFRAMEJAMBDEPTH) Is Nothing _
                                    AndAlso frameQuestion.Questions.Item(qFRAMEJAMBDEPTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                                    Dim totalCustomJambWidth As Single = frameQuestion.Questions.Item(qCUSTOMJAMBDEPTH).CurrentFloatValue
                                    jambDepth = totalCustomJambWidth
                                    sillDepth = jambDepth
                                End If
                                Dim jambDepthExtension As Single = 0.0
                                Dim custJambExtension As Single = 0.0
                                If Not frameQuestion.Questions.Item("Custom Interior Jamb Extension Width") Is Nothing And Not frameQuestion.Questions.Item(qFRAMEJAMBDEPTH) Is Nothing _
                                    AndAlso frameQuestion.Questions.Item(qFRAMEJAMBDEPTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                                    ' The interior extension is read only with that same jamb
                                    ' answer. Otherwise it stays 0 and the effective depth equals
                                    ' the base depth.
                                    jambDepthExtension = frameQuestion.Questions.Item("Custom Interior Jamb Extension Width").CurrentFloatValue
                                    custJambExtension = jambDepth - jambDepthExtension - baseJambDepth
                                End If
                                ' For example, base 4.5, custom total 7.25 and extension 2 give an
                                ' effective jamb depth of 7.25 - 2 = 5.25.
                                jambDepth -= jambDepthExtension
                                Dim sillQuestion As Question = frameQuestion.Questions.Item(qSILLDEPTH)
                                ' The test is strictly greater, so a sill equal to the effective
                                ' depth gives no warning. Continuing the example, a sill of 5.5
                                ' against 5.25 warns.
                                If sillQuestion.CurrentAnswer.FloatValue > jambDepth Then
                                    Dim oLimitation As New Limitations
                                    oLimitation.LimitationLevel = LimitationLevels.llStatusAllWindows
                                    oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                                    oLimitation.Message = "Please note that the sill will be wider than your jamb on the inside."
                                    If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                                        oLimitation.Message = "Veuillez notez que votre seuil sera plus large que le jambage à l'intérieur."
                                    End If
                                    oCommon.LimitationErrors.Add(oLimitation)
                                    oLimitation.ReferenceToSource = sillQuestion
                                    Return
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same effective jamb depth as the outswing check, but applies to every window that
    ''' has a unit type group, whatever its swing. It warns and stops at the first window whose sill
    ''' depth is positive and below that depth.
    ''' </summary>
    Private Sub WarnSillSmallerThanjamb(ByVal oCommon As VSACommon)
        Try
            For Each oWindow As Window In oCommon.Windows
                If Not oWindow Is Nothing Then
                    Dim oQG As QuestionGroup = oWindow.QuestionGroups.Item(qgUNITTYPE)
                    If oQG IsNot Nothing Then
                        Dim frameQuestion As QuestionGroup = oWindow.QuestionGroups.Item("Frame")
                        If Not frameQuestion Is Nothing Then
                            Dim baseJambDepth As Single = frameQuestion.Questions.Item("Base Jamb Depth").CurrentFloatValue
                            Dim jambDepth As Single = baseJambDepth
                            Dim sillDepth As Single = baseJambDepth
                            If Not frameQuestion.Questions.Item(qCUSTOMJAMBDEPTH) Is Nothing And Not frameQuestion.Questions.Item(qFRAMEJAMBDEPTH) Is Nothing _
                                AndAlso frameQuestion.Questions.Item(qFRAMEJAMBDEPTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                                Dim totalCustomJambWidth As Single = frameQuestion.Questions.Item(qCUSTOMJAMBDEPTH).CurrentFloatValue
                                jambDepth = totalCustomJambWidth
                                sillDepth = jambDepth
                            End If
                            Dim jambDepthExtension As Single = 0.0
                            Dim custJambExtension As Single = 0.0
                            If Not frameQuestion.Questions.Item("Custom Interior Jamb Extension Width") Is Nothing And Not frameQuestion.Questions.Item(qFRAMEJAMBDEPTH) Is Nothing _
                                AndAlso frameQuestion.Questions.Item(qFRAMEJAMBDEPTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                                jambDepthExtension = frameQuestion.Questions.Item("Custom Interior Jamb Extension Width").CurrentFloatValue
                                custJambExtension = jambDepth - jambDepthExtension - baseJambDepth
                            End If
                            jambDepth -= jambDepthExtension
                            Dim sillQuestion As Question = frameQuestion.Questions.Item(qSILLDEPTH)
                            ' A sill depth of zero or less is skipped, so an unset sill never
                            ' warns. For example, with base 4.5 and no custom answer, a sill of 4
                            ' warns and a sill of 4.5 does not.
                            If sillQuestion IsNot Nothing AndAlso sillQuestion.CurrentAnswer.FloatValue > 0 AndAlso sillQuestion.CurrentAnswer.FloatValue < jambDepth Then
                                Dim oLimitation As New Limitations
                                oLimitation.LimitationLevel = LimitationLevels.llStatusAllWindows
                                oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                                oLimitation.Message = "Please note that the sill is smaller than you jamb. It is feasible but not typical. Please verify."
                                If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                                    oLimitation.Message = "Veuillez notez que votre seuil sera plus étroit que le jambage. Bien que faisable, ce n'est pas typique. SVP Vérifier."
                                End If
                                oCommon.LimitationErrors.Add(oLimitation)
                                oLimitation.ReferenceToSource = sillQuestion
                                Return
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For each window's Frame group, works out the smallest allowed protruding sill length and
    ''' checks the sill horn length, then the custom sill extension length, against it. The first
    ''' positive value below that minimum adds one warning for the selected window only and ends the
    ''' scan.
    ''' </summary>
    Private Sub WarnProtrudingSill(ByVal oCommon As VSACommon)
        Try
            For Each oW As Window In oCommon.Windows
                If oW IsNot Nothing Then
                    Dim qG As QuestionGroup = oW.QuestionGroups.Item("Frame")
                    If qG IsNot Nothing Then
                        Dim sillHornQuestion As Question = qG.Questions.Item("Sill w/Horn Length (tip to tip)")
                        Dim sillHornExtQuestion As Question = qG.Questions.Item("Custom Sill Extension Length")
                        Dim brickMouldDepthQuestion As Question = qG.Questions.Item("Brickmould Width (tip to tip)")
                        Dim brickMouldDepth As Single = 0.0
                        ' A visible Brickmould Width answer sets the minimum, and when that
                        ' question is hidden the parent set's Overall Frame Width is used instead.
                        ' When the question is absent the minimum stays 0, so no positive length
                        ' can fall below it.
                        If brickMouldDepthQuestion IsNot Nothing Then
                            If brickMouldDepthQuestion.Visible Then
                                brickMouldDepth = brickMouldDepthQuestion.CurrentFloatValue
                            Else
                                brickMouldDepth = oW.ParentWindowset.Dimensions.Item("Overall Frame Width").Value
                            End If
                        End If

                        If sillHornQuestion IsNot Nothing Then
                            If sillHornQuestion.Visible Then
                                ' For example, a minimum of 38 and a horn length of 36 warn with
                                ' "at least 38". A horn length of 0 counts as unanswered and is
                                ' skipped.
                                If sillHornQuestion.CurrentFloatValue > 0 And sillHornQuestion.CurrentFloatValue < brickMouldDepth Then
                                    Dim oLimitation As New Limitations
                                    oLimitation.LimitationLevel = LimitationLevels.llStatusOnlySelectedWindow
                                    oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                                    oLimitation.Message = "Please note that the protruding sill must be at least " & brickMouldDepth & ". Please adjust your answer."
                                    If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                                        oLimitation.Message = "Veuillez noter que la partie du seuil qui dépasse doit mesurer " & brickMouldDepth & " au minimum. Veuillez ajuster votre réponse."
                                    End If
                                    oCommon.LimitationErrors.Add(oLimitation)
                                    oLimitation.ReferenceToSource = sillHornQuestion
                                    Return
                                End If
                            End If
                        End If

                        ' This is reached only when the horn length did not warn. It reads the
                        ' value through CurrentAnswer.FloatValue rather than CurrentFloatValue.
                        If sillHornExtQuestion IsNot Nothing Then
                            If sillHornExtQuestion.Visible Then
                                If sillHornExtQuestion.CurrentAnswer.FloatValue > 0 And sillHornExtQuestion.CurrentAnswer.FloatValue < brickMouldDepth Then
                                    Dim oLimitation As New Limitations
                                    oLimitation.LimitationLevel = LimitationLevels.llStatusOnlySelectedWindow
                                    oLimitation.LimitationType = LimitationTypes.ltUserReviewRecommended
                                    oLimitation.Message = "Please note that the protruding sill must be at least " & brickMouldDepth & ". Please adjust your answer."
                                    If Not oCommon Is Nothing AndAlso CommonConstants.TranslateToFrench(oCommon) Then
                                        oLimitation.Message = "Veuillez noter que la partie du seuil qui dépasse doit mesurer " & brickMouldDepth & " au minimum. Veuillez ajuster votre réponse."
                                    End If
                                    oCommon.LimitationErrors.Add(oLimitation)
                                    oLimitation.ReferenceToSource = sillHornExtQuestion
                                    Return
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

#Region "Although this code is flawed, it must remain so that the question can be reused in an existing order"
    ''' <summary>
    ''' Returns False when, in any window set, two visible, answered commodity door questions have
    ''' different backend names. It returns True otherwise, including when oCommon is Nothing or no
    ''' such question exists. The first answer captured in each set is the reference, and later
    ''' answers are compared only against it.
    ''' </summary>
    Private Function ValidateCommodityOptions(ByVal oCommon As VSACommon) As Boolean

        'This flag is set once a visible, answered commodity door question is encountered
        Dim CommodityDoorEncounteredFirst As Boolean = False
        'This bool value will be used as a flag to determine if there is a conflict - false means problems
        Dim CommodityDoorOKFlag As Boolean = True
        'This string will be used as the point of comparison as the loops search for a match or conflict
        Dim CommodityDoorToCompare As String

        ' Is Nothing = False is a not-null test, and skipping this block leaves the result True.
        If oCommon Is Nothing = False Then
            'Loop through each windowset
            For Each oWindowSet As Windowset In oCommon.WindowSets

                ' The reference is cleared for each window set, so answers are compared only
                ' within a set, never across sets.
                CommodityDoorToCompare = ""
                'Loop through each window (unit) and check "Commodity Door" question and its value
                For Each oWindow As Window In oWindowSet.Windows
                    'Not every window will even have the "Commodity Door" question at all (not every window has a "Unit Type" qg).
                    'Some may have it, but the question's "Visible" property may be false.  In either of these cases, the question can be skipped
                    If oWindow.QuestionGroups(qgUNITTYPE) Is Nothing = False AndAlso _
                        oWindow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY) Is Nothing = False AndAlso _
                        oWindow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).Visible = True AndAlso _
                        oWindow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer Is Nothing = False Then

                        'If we get to this point, then there IS a visible commodity door question and it IS answered

                        'Set this value to true - this flag's value will not change back to false
                        CommodityDoorEncounteredFirst = True

                        'If the string is still empty, then this window is the first answered commodity question encountered in the windowset
                        '   Capture it for use as the point of comparison
                        If CommodityDoorToCompare <> "" Then
                            'If this is NOT the first window with an answered "Commodity Door" question, then we'll compare value with the one already stored
                            'If they are different, then set the flag to false (which means "problems encountered")

                            If oWindow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName <> CommodityDoorToCompare Then
                                ' A reference of UNANSWERED, in any case, never fails the check,
                                ' and since the reference is never replaced, the rest of that set
                                ' passes as well. For example, UNANSWERED, A, B returns True,
                                ' while A, UNANSWERED returns False.
                                If CommodityDoorToCompare.ToUpper <> "UNANSWERED" Then
                                    ' Once the flag is False it is never reset, so the loops run
                                    ' to the end without changing the result.
                                    CommodityDoorOKFlag = False
                                Else
                                    Continue For
                                End If
                            End If
                        Else
                            CommodityDoorToCompare = oWindow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName
                        End If
                    End If
                Next
            Next

        End If


        'Return the result of the comparison
        Return CommodityDoorOKFlag

    End Function
#End Region

End Class
