' Fills in product identifiers, packaging choices and answer visibility for door windows, working
' only through question and answer objects fetched from each window's question groups. The SKU is
' encoded first, and the UPC is then derived from that SKU, so the two must be set in that order.
' The packaging, executive-slab, decorative-glass and glass-presence checks read the current
' backend answer names. The configuration-venting filter copies visible answers from one reference
' window to the door and sidelite windows in a set, then narrows them by the venting answers.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.UserLibrary
Imports ZALDETIA.WindowClassLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "SKU and UPC"
    ''' <summary>
    ''' Writes a locked SKU and a locked UPC onto the window's unit-type questions. Any exception
    ''' ends the method quietly, keeping whatever was already written, for example a SKU set before
    ''' a UPC lookup failed.
    ''' </summary>
    Private Sub SetProductSkuAndUpc(ByVal oW As Window)
        Try

            Dim stSKU As String = ""
            Dim stUPC As String = ""
            ' Series 20 is encoded with the doorlite smart-code routine, and every other series
            ' uses the general one.
            If oW.SeriesID = 20 Then
                stSKU = EncodeConfigurationAsSmartCodeDoorlite(oW)
            Else
                stSKU = EncodeConfigurationAsSmartCode(oW)
            End If

            Dim oSKUQuestion As Question = GetQuestion(oW, qgUNITTYPE, qUNITTYPE__INTERNAL_PRODUCT_SKU)
            If Not oSKUQuestion Is Nothing Then
                oSKUQuestion.Locked = True
                oSKUQuestion.CurrentStringValue = stSKU
            End If

            ' The UPC follows one of three paths: series 20 uses a plain lookup, non-STANDARD
            ' branding uses a branded lookup, and STANDARD branding goes to the client-specific
            ' rule.
            If oW.SeriesID <> 20 Then
                ' This STANDARD test compares the answer as it is, while the branding value below
                ' is upper-cased before it is compared.
                If GetAnswerBackendName(oW, qgUNITTYPE, qUNITTYPE__PRODUCT_BRANDING) <> "STANDARD" Then
                    Dim stLookupValue As String = ""
                    ' Defaults for brandings other than NUANCE and OREANA: an empty lookup value
                    ' with series criteria "1".
                    Dim stSeriesCriteria As String = "1"
                    Dim sBranding As String = GetAnswerBackendName(oW, qgUNITTYPE, qUNITTYPE__PRODUCT_BRANDING).ToUpper
                    If sBranding = "NUANCE" Then
                        stSeriesCriteria = "12"
                        ' For example, series 22 with NUANCE looks up "NUANCE2023" with criteria
                        ' "12", and series 25 looks up "RONA".
                        Select Case oW.SeriesID
                            Case 21, 22, 23, 24
                                stLookupValue = "NUANCE2023"
                            Case Else
                                stLookupValue = "RONA"
                        End Select
                    ElseIf sBranding = "OREANA" Then
                        stSeriesCriteria = "12"
                        ' Only series 21 gets OREANA2023. Any other series with OREANA uses HOME.
                        Select Case oW.SeriesID
                            Case 21 : stLookupValue = "OREANA2023"
                            Case Else : stLookupValue = "HOME"
                        End Select
                    End If
                    ' Attribute group 509 is searched with the SKU just encoded, so a change to
                    ' the SKU encoding changes which UPC is found.
                    stUPC = EncodeConfigurationAsSmartCode_LookupAttribute(509, stSKU, stLookupValue, "Y", stSeriesCriteria)
                    ' A branded product whose lookup finds nothing still gets a non-empty fallback
                    ' UPC, so the UPC question stays visible.
                    If stUPC = "" Then
                        stUPC = "999999999993"
                    End If
                Else
                    'check for the D1994 client discount UPC
                    stUPC = getUpc_D1994_DraveTor(oW)
                End If
            Else
                stUPC = EncodeConfigurationAsSmartCode_LookupAttribute(509, stSKU, "", "Y", "1")
            End If

            Dim oUPCQuestion As Question = GetQuestion(oW, qgUNITTYPE, qUNITTYPE__GROUP_UPC)
            If Not oUPCQuestion Is Nothing Then
                oUPCQuestion.Locked = True
                oUPCQuestion.CurrentStringValue = stUPC
                ' The UPC question is shown only when a UPC was found. An empty result, such as
                ' from the STANDARD path, hides it.
                oUPCQuestion.Visible = If(stUPC = "", False, True)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns a fixed UPC only for series 14 windows whose parent's client integration ID is
    ''' "D1994" and whose commodity answer is BUILDER. Every other case, including an exception or
    ''' an unmatched width, returns an empty string.
    ''' </summary>
    Private Function getUpc_D1994_DraveTor(ByVal oW As Window)
        Dim stUPC As Object = ""
        Try
            ' The parent must exist before the client integration ID is read from it, which is why
            ' the Nothing test comes first in the AndAlso chain.
            If Not oW.ParentCommon Is Nothing _
            AndAlso oW.SeriesID = 14 _
            AndAlso GetClientIntegrationID(oW.ParentCommon) = "D1994" _
            AndAlso GetAnswerBackendName(oW, qgUNITTYPE, qCOMMODITY) = "BUILDER" Then
                Dim stVentingType As String = GetAnswerBackendName(oW, qgUNITTYPE, qUNITTYPE__OPERATION_VENTING)
                Dim stGlassFamily As String = GetAnswerBackendName(oW, qgDOORPANEL, qDOORPANELGLASSFAMILY)
                ' Slabs with the BORE NO GLASS family come in widths 32, 34 and 36. Every other
                ' glass family adds width 30.
                If stGlassFamily = "BORE NO GLASS" Then
                    If IsSlabCallWidth(oW, "32") Then
                        ' In each width pair, a venting answer containing "LEFT" selects the first
                        ' code. For example, a 34 slab with glass and venting "RIGHT" returns
                        ' "2100011050".
                        stUPC = IIf(stVentingType.Contains("LEFT"), "2100011090", "2100011100")
                    ElseIf IsSlabCallWidth(oW, "34") Then
                        stUPC = IIf(stVentingType.Contains("LEFT"), "2100011110", "2100011120")
                    ElseIf IsSlabCallWidth(oW, "36") Then
                        stUPC = IIf(stVentingType.Contains("LEFT"), "2100011130", "2100011140")
                    End If
                Else
                    If IsSlabCallWidth(oW, "30") Then
                        stUPC = IIf(stVentingType.Contains("LEFT"), "2100011000", "2100011010")
                    ElseIf IsSlabCallWidth(oW, "32") Then
                        stUPC = IIf(stVentingType.Contains("LEFT"), "2100011020", "2100011030")
                    ElseIf IsSlabCallWidth(oW, "34") Then
                        stUPC = IIf(stVentingType.Contains("LEFT"), "2100011040", "2100011050")
                    ElseIf IsSlabCallWidth(oW, "36") Then
                        stUPC = IIf(stVentingType.Contains("LEFT"), "2100011060", "2100011070")
                    End If
                End If
            End If
        Catch ex As Exception
            stUPC = ""
        End Try

        Return stUPC
    End Function

#End Region

#Region "Packaging Type"
    ''' <summary>
    ''' Limits the packaging-type answers on slider doors. Internal options show every answer, a
    ''' brickmould or nail-fin choice allows only Wood, and otherwise the answers listed for the
    ''' client are shown.
    ''' </summary>
    Private Sub ManagePackagingType(ByVal oW As Window, ByVal oC As MIREVELCommon)
        Try
            ' Non-slider doors leave the packaging question untouched.
            If Not IsThisASliderDoor(oC) Then Exit Sub
            Dim ostyleQuestion As Question = GetQuestion(oW, qgUNITTYPE, qUNITTYPE__PACKAGING_TYPE)
            If ostyleQuestion Is Nothing Then
                Exit Sub
            End If

            If GetAnswerBackendName(oW, qgUNITTYPE, qUNITINTERNALOPTIONS) = "YES" Then
                ostyleQuestion.ShowAllAnswers()
            ElseIf GetAnswerBackendName(oW, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN) <> "" _
            AndAlso GetAnswerBackendName(oW, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN) <> "UNANSWERED" _
            AndAlso GetAnswerBackendName(oW, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN) <> "NONE" _
            AndAlso GetAnswerBackendName(oW, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN) <> "Nail Fin Only".ToUpper Then
                For Each ostyleAnswer As Answer In ostyleQuestion.Answers
                    If ostyleAnswer.BackendName = "Wood" Then
                        ostyleAnswer.Visible = True
                    Else
                        ostyleAnswer.Visible = False
                    End If
                Next
            Else
                'get lookup group
                Dim pClientIntegrationID As String = GetClientIntegrationID(oC)
                ' With no client integration ID, the answers keep their current visibility.
                If Not pClientIntegrationID Is Nothing AndAlso pClientIntegrationID <> "" Then
                    ' Attribute group 522 holds one row per packaging answer allowed for the
                    ' client. Quotes in the ID are doubled so it fits inside the SQL literal.
                    Dim stsql As String = "SELECT AttrValue FROM attributes WHERE GroupID = 522 AND Attr1 = '" & pClientIntegrationID.Replace("'", "''") & "' ORDER BY Attr1"
                    Dim bDs As DataTable = Nothing
                    FillAttributeDataset(stsql, bDs)

                    For Each ostyleAnswer As Answer In ostyleQuestion.Answers
                        Dim blFound As Boolean = False
                        For Each dr As DataRow In bDs.Rows
                            If Not dr Is Nothing Then
                                ' Answer names are matched against the first column without regard
                                ' to case.
                                If ostyleAnswer.BackendName.ToUpper = dr(0).ToString.ToUpper Then
                                    blFound = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' Regular and Unanswered are always visible. Regular becomes the default
                        ' only when no default is set yet.
                        If ostyleAnswer.BackendName = "Regular" OrElse ostyleAnswer.BackendName = "Unanswered" Then
                            ostyleAnswer.Visible = True
                            If ostyleQuestion.DefaultAnswer = "" AndAlso ostyleAnswer.BackendName <> "Unanswered" Then
                                ostyleQuestion.DefaultAnswer = ostyleAnswer.BackendName
                            End If
                        Else
                            If blFound Then
                                ostyleAnswer.Visible = True
                                ' Each listed answer overwrites the default in turn, so the last
                                ' matching answer in question order becomes the default, ahead of
                                ' Regular.
                                ostyleQuestion.DefaultAnswer = ostyleAnswer.BackendName
                            Else
                                ostyleAnswer.Visible = False
                            End If
                        End If
                    Next
                    Dim isposted As Boolean = True
                    ' The default is applied only when nothing real is chosen, so an answer the
                    ' user already picked is kept. False is passed as the posted flag.
                    If ostyleQuestion.CurrentAnswer Is Nothing OrElse ostyleQuestion.CurrentAnswerBackendName = "Unanswered" Then
                        isposted = False
                        ostyleQuestion.SetDefaultAnswer(isposted)
                    End If
                    bDs.Dispose()
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "NOBLE PANEL"

    ''' <summary>
    ''' Returns True as soon as any window's steel-slab answer contains "EXECUTIVE". Sidelites are
    ''' read from the sidelite panel group, and all other types from the door panel group. An empty
    ''' or missing set gives False.
    ''' </summary>
    Private Function IsAnySlabNoble(ByRef wset As Windowset) As Boolean
        Dim retVal As Boolean = False
        Dim oQG As QuestionGroup = Nothing
        Dim oQL As Question = Nothing
        Try
            If wset Is Nothing Then Return retVal
            For Each w As Window In wset.Windows
                If w Is Nothing Then Continue For
                If w.ProductType = ProductTypes.Sidelite Then
                    If GetAnswerBackendName(w, qgSIDELITEPANEL, qSIDELITESTEELSLAB).Contains("EXECUTIVE") Then
                        Return True
                    Else
                        Continue For
                    End If
                Else
                    If GetAnswerBackendName(w, qgDOORPANEL, qDOORPANELSTEELSLAB).Contains("EXECUTIVE") Then
                        Return True
                    Else
                        Continue For
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Return retVal
    End Function
    ''' <summary>
    ''' Each window is judged on its own answers. A decorative family sets True, and a Q470, Q550,
    ''' Elevation or Venting answer on the same window clears it again. Any decorative window makes
    ''' the result True. The family match is case-sensitive.
    ''' </summary>
    Private Function IsAnyGlassDecorative(ByRef wset As Windowset) As Boolean
        Dim retVal As Boolean = False
        If Not wset Is Nothing Then
            For Each w As Window In wset.Windows
                ' This check sits at the top of the loop, so a decorative window ends the loop
                ' when the next window is reached. A decorative last window is returned by the
                ' final Return instead.
                If retVal Then Return True
                If Not w Is Nothing Then
                    If w.ProductType = ProductTypes.Sidelite Then
                        Dim glassQG As QuestionGroup = w.QuestionGroups(qgSIDELITEPANEL)
                        If Not glassQG Is Nothing Then
                            Dim glassFamily As Question = glassQG.Questions(qSIDELITEGLASSFAMILY)
                            If Not glassFamily Is Nothing AndAlso (glassFamily.CurrentAnswerBackendName.Contains("Novatech") _
                            Or glassFamily.CurrentAnswerBackendName.Contains("Specialty") _
                            Or glassFamily.CurrentAnswerBackendName.Contains("Verre") _
                            Or glassFamily.CurrentAnswerBackendName.Contains("Trimlite") _
                            Or glassFamily.CurrentAnswerBackendName.Contains("Vitre")) Then
                                retVal = True
                            End If
                            ' These clearing checks run after the family check on the same window,
                            ' so a Q470, Q550, Elevation or Venting answer overrides a decorative
                            ' family.
                            Dim NovaOrientGlassType As Question = glassQG.Questions(qSIDELITEGLASSNOVATECH)
                            If Not NovaOrientGlassType Is Nothing AndAlso Not NovaOrientGlassType.CurrentAnswerBackendName Is Nothing Then
                                If NovaOrientGlassType.CurrentAnswerBackendName.Contains("Q470") _
                                Or NovaOrientGlassType.CurrentAnswerBackendName.Contains("Q550") _
                                Or NovaOrientGlassType.CurrentAnswerBackendName.Contains("Elevation") Then
                                    retVal = False
                                End If
                            End If
                            Dim glassSpecOptions As Question = glassQG.Questions(qSIDELITEGLASSSPECIALTY)
                            If Not glassSpecOptions Is Nothing AndAlso Not glassSpecOptions.CurrentAnswerBackendName Is Nothing Then
                                If glassSpecOptions.CurrentAnswerBackendName.Contains("Venting") Then
                                    retVal = False
                                End If
                            End If
                        End If
                    Else
                        Dim glassQG As QuestionGroup = w.QuestionGroups(qgDOORPANEL)
                        If Not glassQG Is Nothing Then
                            Dim glassFamily As Question = glassQG.Questions(qDOORPANELGLASSFAMILY)
                            If Not glassFamily Is Nothing AndAlso (glassFamily.CurrentAnswerBackendName.Contains("Novatech") _
                            Or glassFamily.CurrentAnswerBackendName.Contains("Specialty") _
                            Or glassFamily.CurrentAnswerBackendName.Contains("Verre") _
                            Or glassFamily.CurrentAnswerBackendName.Contains("Trimlite") _
                            Or glassFamily.CurrentAnswerBackendName.Contains("Vitre")) Then
                                retVal = True
                            End If
                            Dim NovaOrientGlassType As Question = glassQG.Questions(qDOORPANELGLASSNOVATECH)
                            If Not NovaOrientGlassType Is Nothing AndAlso Not NovaOrientGlassType.CurrentAnswerBackendName Is Nothing Then
                                If NovaOrientGlassType.CurrentAnswerBackendName.Contains("Q470") _
                                Or NovaOrientGlassType.CurrentAnswerBackendName.Contains("Q550") _
                                Or NovaOrientGlassType.CurrentAnswerBackendName.Contains("Elevation") Then
                                    retVal = False
                                End If
                            End If
                            Dim glassSpecOptions As Question = glassQG.Questions(qDOORPANELGLASSSPECIALTY)
                            If Not glassSpecOptions Is Nothing AndAlso Not glassSpecOptions.CurrentAnswerBackendName Is Nothing Then
                                If glassSpecOptions.CurrentAnswerBackendName.Contains("Venting") Then
                                    retVal = False
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        Return retVal
    End Function
    ''' <summary>
    ''' Returns True when any window shows real glass, meaning a glass family that is not empty and
    ''' contains neither CUT OUT nor NO GLASS. Windows of product types not listed in the Select are
    ''' ignored.
    ''' </summary>
    Function DoesDoorContainAnyGlassAndMoulding(ByVal ocommon As VSACommon) As Boolean
        Dim retVal As Boolean = False
        If Not ocommon Is Nothing Then
            For Each ow As Window In ocommon.Windows
                Select Case ow.ProductType
                    Case ProductTypes.Sidelite
                        Dim pdirectlite As String = GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).ToUpper
                        ' A sidelite counts only when its direct-set option contains STEEL. Other
                        ' sidelites never make the result True.
                        If pdirectlite.Contains("STEEL") Then
                            Dim pF As String = GetAnswerBackendName(ow, qgSIDELITEPANEL, qSIDELITEGLASSFAMILY).ToUpper
                            If pF.Contains("CUT OUT") _
                                    Or pF.Contains("NO GLASS") _
                                    Or pF = "" Then
                            Else
                                retVal = True
                            End If

                        End If
                    ' These door types read the door panel glass family, upper-cased, with the
                    ' same no-glass rules as the sidelites.
                    Case ProductTypes.AtticDoor, ProductTypes.BifoldDoor, ProductTypes.FSMTDBargeDoor, ProductTypes.DutchDoor, ProductTypes.SingleArchedDoor, ProductTypes.FSLXDoor
                        Dim pF As String = GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSFAMILY).ToUpper
                        If pF.Contains("CUT OUT") Or pF.Contains("NO GLASS") Or pF = "" Then
                        Else
                            retVal = True
                        End If
                End Select
            Next
        End If

        Return retVal

    End Function
    ''' <summary>
    ''' Hides the Executive Panel slab answer when the panel question offers nothing real to choose.
    ''' The slab question is left alone if the panel question is missing.
    ''' </summary>
    Private Sub ValidateDoorPanelNoblePanelQuestion(ByVal oSteelSlab As Question, ByVal oNobelPanel As Question)
        If Not oNobelPanel Is Nothing Then
            Dim visibleAns As Object = oNobelPanel.VisibleAnswerCount
            ' A visible Unanswered entry is not a real choice. For example, a count of 1 made up
            ' only of Unanswered drops to 0, and the slab answer is hidden.
            If Not oNobelPanel.Answers("Unanswered") Is Nothing AndAlso oNobelPanel.Answers("Unanswered").Visible Then visibleAns -= 1
            If visibleAns > 0 Then Exit Sub
            If Not oSteelSlab Is Nothing AndAlso Not oSteelSlab.Answers("Executive Panel") Is Nothing Then
                oSteelSlab.Answers("Executive Panel").Visible = False
            End If
        End If
    End Sub

#End Region

#Region "Romance Configuration<=>Operation_Venting"
    ''' <summary>
    ''' Uses the given window's configuration-venting question as the reference list, then limits
    ''' each entry-door-sidelite, cottage-door and sidelite window's copy to answers that agree with
    ''' that window's visible venting answers.
    ''' </summary>
    Private Sub FilterSemiActiveConfigurationOperationVenting(ByVal oWS As Windowset, Optional ByVal oWindow As Window = Nothing)
        Try
            Dim oQG As Question = GetQuestion(oWindow, qgUNITTYPE, "Configuration Operation / Venting")
            Dim ostaticQues As Question = Nothing
            ' Without a reference question, no window in the set is changed.
            If oQG Is Nothing Then Exit Sub
            For Each oW As Window In oWS.Windows
                Select Case oW.ProductType
                    Case ProductTypes.EntryDoorSidelites, ProductTypes.CottageDoor, ProductTypes.Sidelite
                        ostaticQues = GetQuestion(oW, qgUNITTYPE, "Configuration Operation / Venting")
                        If ostaticQues Is Nothing Then Continue For
                        ' The window's answers are reset to exactly the reference question's
                        ' visible answers, keeping only names that exist on both.
                        ostaticQues.HideAllAnswers()
                        For Each ans As Answer In oQG.Answers
                            If ans.Visible Then
                                If Not ostaticQues.Answers(ans.BackendName) Is Nothing Then
                                    ostaticQues.Answers(ans.BackendName).Visible = ans.Visible

                                End If
                            End If
                        Next
                        Dim olQ As Question = GetQuestion(oW, qgUNITTYPE, qUNITTYPE__OPERATION_VENTING)
                        If Not olQ Is Nothing Then
                            For Each ans As Answer In ostaticQues.GetVisibleAnswers
                                If ans.BackendName <> "Unanswered" Then
                                    ' Each configuration is hidden first and shown again only if a
                                    ' visible venting answer agrees with it.
                                    ans.Visible = False
                                    For Each ans2 As Answer In olQ.GetVisibleAnswers
                                        If ans2.BackendName <> "Unanswered" Then
                                            If Not ValidateConfigurationOperationContainsConfiguration(ans.BackendName, ans2.BackendName) Then
                                                ' ValidateConfigurationOperationContainsConfiguration
                                                ' returning False rejects the pair, except that
                                                ' "Direct Set Sidelite" accepts names containing
                                                ' "SL-DS" and "Fixed Sidelite" accepts "Fixed SL" or
                                                ' "SL-FX". Continue For here moves to the next
                                                ' venting answer.
                                                If ans2.BackendName = "Direct Set Sidelite" AndAlso ans.BackendName.Contains("SL-DS") Then
                                                ElseIf ans2.BackendName = "Fixed Sidelite" AndAlso (ans.BackendName.Contains("Fixed SL") OrElse ans.BackendName.Contains("SL-FX")) Then
                                                Else
                                                    Continue For
                                                End If
                                            End If
                                            ans.Visible = True
                                            Dim pM As String = GetAnswerBackendName(oW, qgUNITTYPE, qUNITTYPE__MULLING_CONSTRUCTION_METHOD)
                                            ' With modular, double-jamb or mastergrain mulling,
                                            ' semi-operational and semi-active configurations stay
                                            ' hidden, even when a venting answer agrees with them.
                                            If pM.Contains("MODULAR") _
                                             OrElse pM.Contains("DOUBLE-JAMB") _
                                             OrElse pM.Contains("MASTERGRAIN") Then
                                                If ans.BackendName.Contains("Semi Operational") _
                                                 OrElse ans.BackendName.Contains("Semi Oper") _
                                                 OrElse ans.BackendName.Contains("Semi Active") _
                                                 OrElse ans.BackendName.Contains("Semi-Active") Then
                                                    ans.Visible = False
                                                End If

                                            End If
                                            ' Only the first agreeing venting answer is used for
                                            ' each configuration.
                                            Exit For
                                        End If
                                    Next
                                    ' A configuration hidden on one window is hidden on every
                                    ' window in the set that has the question, the reference
                                    ' window included, so later windows cannot bring it back.
                                    If Not ans.Visible Then
                                        For Each oWN As Window In oWS.Windows
                                            Dim oQuest As Question = GetQuestion(oWN, qgUNITTYPE, "Configuration Operation / Venting")
                                            If Not oQuest Is Nothing Then
                                                If Not oQuest.Answers(ans.BackendName) Is Nothing Then oQuest.Answers(ans.BackendName).Visible = False
                                            End If
                                        Next

                                    End If
                                End If
                            Next
                        End If

                End Select
            Next
        Catch ex As Exception

        End Try
    End Sub


#End Region
End Class
