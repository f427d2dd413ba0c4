' Evaluates named conditions from the window question filter script and returns True when the
' filtered item should be shown. CustomCondition dispatches on FunctionName through one long
' If/ElseIf chain, and the first branch that matches wins. A few names are matched exactly and
' without regard to case, while most are matched by case-sensitive substring. Several names carry
' an argument appended to them, such as a size, region, group, ID or count, which is stripped out
' and compared. Each branch reads the current window, its parent windowset or its parent common
' from Params, and usually hands off to shared helpers or other members of this partial class;
' anything a branch does not return itself, including unknown names, ends in the base class
' implementation.
Imports NonCS_WindowQuestionFiltering

Partial Public Class BrickmouldDimensionCalculator ' TransformLogic.vb
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Define Functions to be used in filters here.
    '''   Functions in the filter script should follow this format:
    '''   In your script: FunctionName(option)
    '''   In this method: "FunctionName&option" (no parentheses!)
    ''' </summary>
    ''' <param name="FunctionName">The text of the function, in the form of "FunctionName&option"</param>
    ''' <param name="Params">CustomWindowQuestionFilterConditionParam object</param>
    ''' <returns>True when item should be visible</returns>
    Protected Overrides Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWindowQuestionFilterConditionParam) As Boolean
        ' Both names share this branch; the sidelite variant swaps in the sidelite panel group and
        ' the sidelite question name below. The result is True only when the question has no
        ' visible answer besides the "Unanswered" placeholder. For example, 1 visible answer that
        ' is "Unanswered" gives 0 and returns True, while 3 visible answers including it give 2
        ' and fall through to the base class. Slider doors, a missing group and a missing question
        ' also fall through.
        If FunctionName = "ValidateDoorPanelNoblePanelQuestion" Or FunctionName = "ValidateDoorPanelNoblePanelQuestion_Sidelite" Then
                'Ensure the "Executive Panel" question is not blank in Paradigm before adding it to centerpoint otherwise it will throw an error message in CP.
                If Not Params.Window Is Nothing Then
                    If Not (CSSharedFunctions.IsThisASliderDoor(Params.Window)) Then
                        ' The group defaults to the door panel group and is replaced for the
                        ' sidelite variant, so the Nothing check below covers whichever group was
                        ' chosen.
                        Dim tmpQuestionGroup As QuestionGroup = Params.Window.QuestionGroups(qgDOORPANEL)
                        If FunctionName = "ValidateDoorPanelNoblePanelQuestion_Sidelite" Then
                            tmpQuestionGroup = Params.Window.QuestionGroups(qgSIDELITEPANEL)
                        End If
                        If Not tmpQuestionGroup Is Nothing Then
                            Dim tmpQuestion As Question = tmpQuestionGroup.Questions("Executive Panel")
                            If FunctionName = "ValidateDoorPanelNoblePanelQuestion_Sidelite" Then
                                tmpQuestion = tmpQuestionGroup.Questions("Sidelite Executive Panel")
                            End If
                            If Not tmpQuestion Is Nothing Then
                                Dim count As Object
                                count = tmpQuestion.VisibleAnswerCount
                                ' The placeholder is subtracted only when it exists and is
                                ' visible, so a hidden or absent placeholder leaves the count
                                ' unchanged.
                                If Not tmpQuestion.Answers("Unanswered") Is Nothing AndAlso tmpQuestion.Answers("Unanswered").Visible() Then
                                    count -= 1
                                End If
                                If (count > 0) Then
                                    ' Executive Panel has a value.
                                Else
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
        ElseIf FunctionName.ToUpper = "ISSELECTEDPARTSERVICE" Then
                ' This name is matched without regard to case. For parts products the part
                ' category and number are read from the parts group; if a lookup throws, any value
                ' read before it is kept, the rest stay empty, and the helper is still called with
                ' them. Non-parts windows and a missing window return False here rather than
                ' reaching the base class.
                If Not Params.Window Is Nothing Then
                    If Params.Window.ProductType = ProductTypes.Parts Then
                        Dim val As Boolean = False
                        Dim PartCategory As String = ""
                        Dim PartNumber As String = ""
                        Try
                            PartCategory = Params.Window.QuestionGroups(qgPARTS).Questions("Part Category").CurrentStringValue
                            PartNumber = Params.Window.QuestionGroups(qgPARTS).Questions("Part Number").CurrentStringValue
                        Catch ex As Exception
                            'Do Nothing
                        End Try
                        val = isSelectedPartForService(PartCategory, PartNumber)
                        Return val
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
        Else
                ' Any name containing "QuestionVisible" is caught here, before any later substring
                ' branch. The longer prefix "QuestionVisibleAndValue" is removed first, because
                ' removing the shorter one first would leave "AndValue" in the text. Underscores
                ' then become spaces, so "QuestionVisibleAndValueFrame_Color" becomes "Frame
                ' Color". Both prefixes lead to the same visibility test, and no answer value is
                ' checked here.
                If FunctionName.Contains("QuestionVisible") Then
                    Dim QuestText As String = FunctionName
                    If QuestText.Contains("QuestionVisibleAndValue") Then
                        QuestText = Replace(QuestText, "QuestionVisibleAndValue", "") ' === Remove FuncPrefix # 1
                    End If
                    If QuestText.Contains("QuestionVisible") Then
                        QuestText = Replace(QuestText, "QuestionVisible", "")          ' === Remove FuncPrefix # 2
                    End If
                    QuestText = Replace(QuestText, "_", " ")

                    If Not Params.Window Is Nothing Then
                        ' Groups are scanned in order. In each group an exact question name is
                        ' tried first, then any question in that same group whose backend name
                        ' starts with the text. If nothing matches anywhere, control falls through
                        ' to the base class.
                        For Each qGroup As QuestionGroup In Params.Window.QuestionGroups
                            Dim Quest As Question = qGroup.Questions(QuestText)
                            If Not Quest Is Nothing Then
                                Return Quest.Visible
                            End If
                            For Each Quest In qGroup.Questions
                                ' ==== IA Control Number Logic
                                If Quest.BackendName.StartsWith(QuestText) Then
                                    ' StartsWith is case-sensitive here, and a shorter text can
                                    ' match a longer backend name; the first such question in the
                                    ' group decides the result.
                                    Return Quest.Visible
                                End If
                            Next
                        Next
                    End If
                ElseIf FunctionName.Contains("IsClientGroup") Then
                    Dim STmpClientGroup As String = ""
                    ' The comparison below is exact apart from case. With a client group of
                    ' "West", only "IsClientGroupWest" returns True, and an empty group matches
                    ' only the bare "IsClientGroup". The guard checks the class's clientInfo, but
                    ' the group is read from the window; no match falls through to the base class.
                    If Not clientInfo Is Nothing Then
                        Dim xClientGroup As String = CSSharedFunctions.GetClientGroup(Params.Window)
                        If Len(xClientGroup) > 0 Then
                            STmpClientGroup = xClientGroup
                        End If
                        If UCase(FunctionName) = UCase("IsClientGroup" + STmpClientGroup) Then
                            Return True
                        End If
                    End If
                ElseIf FunctionName.Contains("HasAltadexDesignColl") Then
                    ' This branch and the ones after it pass the window's parent common, or the
                    ' window itself, straight to a helper and return its answer, so they never
                    ' reach the base class.
                    Return HasNovatechDesignCollectionSlab(Params.Window.ParentCommon)
                ElseIf FunctionName.Contains("IsAssociatedWithCommon") Then ' === ADDED FOR BUG 117796
                    Return Not (Params.Window.ParentCommon Is Nothing)
                ElseIf FunctionName.Contains("IsReadyForQuestionFiltering") Then
                    Return CBool(IsReadyForQuestionFiltering(Params.Window))
                ElseIf FunctionName.Contains("IsBaseProductHingeDoor") Then
                    Return CSSharedFunctions.IsThisAHingeDoor(Params.Window.ParentCommon)
                ElseIf FunctionName.Contains("IsBaseProductSlidingDoorSidelite") Then
                    ' The sidelite test has to come before the plain sliding door test in the next
                    ' branch. "IsBaseProductSlidingDoor" is a substring of
                    ' "IsBaseProductSlidingDoorSidelite" and would otherwise capture it.
                    Return CSSharedFunctions.IsThisASliderDoorSidelite(Params.Window.ParentCommon)
                ElseIf FunctionName.Contains("IsBaseProductSlidingDoor") Then
                    Return CSSharedFunctions.IsThisASliderDoor(Params.Window.ParentCommon)
                ElseIf FunctionName.Contains("isAnyWindowSetWithMastergrainFrame") Then
                    Return isAnyWindowSetWithMastergrainFrame(Params.Window.ParentCommon)
                ElseIf FunctionName.ToUpper = "IsFiberglassSlabSizeAvailable".ToUpper Then
                    Return IsFiberglassSlabSizeAvailable(Params.Window)
                ElseIf FunctionName.ToUpper = "HasAnySidelitePanelAvailable".ToUpper Then
                    ' The flag starts True and turns False if any FGSidelite window in the parent
                    ' windowset has no sidelite panel available. A missing windowset, an empty
                    ' one, or one with no sidelites leaves it True, and the loop checks every
                    ' sidelite without stopping early.
                    Dim fhasavailable As Boolean = True

                    If Not Params.Window.ParentWindowset Is Nothing AndAlso Not Params.Window.ParentWindowset.Windows Is Nothing Then
                        For Each selectwin As Window In Params.Window.ParentWindowset.Windows
                            If selectwin.ProductType = ProductTypes.FGSidelite Then
                                If HasAnySidelitePanelAvailable(selectwin) = False Then
                                    fhasavailable = False
                                End If
                            End If
                        Next
                    End If

                    Return fhasavailable
                ElseIf FunctionName.ToUpper = "DoesDoorContainAnyGlassAndMoulding".ToUpper Then
                    Return DoesDoorContainAnyGlassAndMoulding(Params.Window.ParentCommon)
                ElseIf FunctionName.Contains("IsBaseProduct2Plus2") Then
                    ' The series number 1 is passed to the shared helper as given.
                    Return CSSharedFunctions.IsThisASeries(Params.Window.ParentCommon, 1)
                ElseIf FunctionName.Contains("isCustomEmbossedGardenPanelAvailable") Then
                    Dim embosspanelwidth As Single = 0
                    ' Availability depends on the slider panel width less 3.625, which must fall
                    ' in one of two closed ranges: 29.5 to 30.5 or 24 to 25. For example, a panel
                    ' width of 33.5 gives 29.875 and returns True, 28 gives 24.375 and returns
                    ' True, and 31 gives 27.375 and returns False.
                    embosspanelwidth = CSSharedFunctions.GetSliderPanelWidth(Params.Window)
                    embosspanelwidth = embosspanelwidth - 3.625
                    If embosspanelwidth >= 29.5 And embosspanelwidth <= 30.5 Then
                        Return True
                    ElseIf embosspanelwidth >= 24 And embosspanelwidth <= 25 Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf FunctionName.Contains("ValidateTripleDoorFrameWidth(") Then
                    ' ==== If a function parameter is used (for PassThru scenarios) It can be
                    '      processed like this - 111896
                    Dim Option1 As Single = 0
                    ' The argument is read from the name itself. After upper-casing, the function
                    ' name and the parentheses are removed and a comma becomes a decimal point, so
                    ' "ValidateTripleDoorFrameWidth(36,5)" yields 36.5 through Val. A non-numeric
                    ' argument gives 0, which returns False.
                    Option1 = Val(FunctionName.ToUpper.Replace("ValidateTripleDoorFrameWidth".ToUpper, "").Replace("(", "").Replace(")", "").Replace(",", "."))
                    ' The window's Call Width must equal the argument exactly as a Single. A
                    ' missing Call Width dimension leaves 0 and so never matches a non-zero
                    ' argument; an exception in the lookup is swallowed and falls through to the
                    ' base class.
                    If Not Params.Window Is Nothing And Option1 <> 0 Then
                        Try
                            Dim WinCalW As Single = 0
                            If Not Params.Window.Dimensions("Call Width") Is Nothing Then
                                WinCalW = Params.Window.Dimensions("Call Width").Value
                            End If
                            If Option1 = WinCalW Then
                                Return True
                            Else
                                Return False
                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        Return False
                    End If
                ElseIf FunctionName.Contains("IsSideliteIsNonCustomDecorativeGlass") Then
                    'Sidelite is a full size, but has fixed-size textured glass, which is not available for custom sizes
                    Return IsFullSideliteWithFixedSizeDecorativeGlass(Params.Window)

                ElseIf FunctionName.Contains("IsClientID") Then
                    Dim SIntIDTmp As String = ""
                    If Not clientInfo Is Nothing Then
                        ' This follows the same pattern as the client group test, but uses the
                        ' integration ID from clientInfo: "IsClientID" followed by the ID,
                        ' compared without regard to case.
                        Dim xIDValue As String = clientInfo.IntegrationID.ToString
                        If Len(xIDValue) > 0 Then
                            SIntIDTmp = xIDValue
                        End If
                        If UCase(FunctionName) = UCase("IsClientID" + SIntIDTmp) Then
                            Return True
                        End If
                    End If
                ElseIf FunctionName.Contains("IsClientH2015") Then
                    If Not clientInfo Is Nothing Then
                        Try
                            If Not Params.Window Is Nothing Then
                                ' Returns True when the client price book settings answer contains
                                ' "H2015" in any case. A missing window, a missing question or any
                                ' exception falls through to the base class.
                                Dim Quest As Question = CSSharedFunctions.GetQuestion(Params.Window, qgUNITTYPE, qUNITTYPE_CLIENT_PRICEBOOK_SETTINGS)
                                If Quest.CurrentStringValue.ToUpper.Contains("H2015") Then
                                    Return True
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                ElseIf FunctionName.Contains("IsClientSliderUSD2016") Then
                    Return IsSliderUSD2016PricebookSelected(Params.Window)
                ElseIf FunctionName.ToUpper = "ISUSACLIENTONCADPRICELIST" Then
                    Dim xresult As Boolean = False
                    ' The integration ID is read from the window's own clientInfo, not from the
                    ' class's clientInfo used by other branches.
                    xresult = CSSharedFunctions.isUSAClientOnCanadianPriceList(Params.Window.clientInfo.IntegrationID.ToUpper)
                    Return xresult
                ElseIf FunctionName.ToUpper = "ISCOMMODITYOPTIONVALID" Then
                    Return ValidateCommodityOptions(Params.Window.ParentCommon)
                ElseIf FunctionName.ToUpper = "ISDEV" Then
                    Try
                        ' Returns True only for a fixed set of user names, and only when the
                        ' configured connection string contains a given marker. Every part of the
                        ' test must hold, and any exception falls through to the base class.
                        If Not Me.ParadigmPlusAppConfig Is Nothing AndAlso Not Me.UserObject Is Nothing AndAlso Not Me.UserObject.UserName Is Nothing AndAlso (Me.UserObject.UserName.ToUpper = "ALICEB" Or Me.UserObject.UserName.ToUpper = "BOBK" Or Me.UserObject.UserName.ToUpper = "CAROLM" Or Me.UserObject.UserName.ToUpper = "DANIELP" Or Me.UserObject.UserName.ToUpper = "ERINS") AndAlso CType(Me.ParadigmPlusAppConfig, Global.WeltaRia.ParadigmPlusAppConfig).CenterpointConnectionString.ToUpper.Contains("WTSTEST") Then
                            Return True
                        End If
                    Catch ex As Exception
                    End Try
                ElseIf FunctionName.Contains("IsClientPriceBook") Then
                    Const C_PRICEBOOK_PLATEAU_OUT As String = "H2009"
                    Dim STmpPriceBook As String = ""
                    If Not clientInfo Is Nothing Then
                        Dim xPBFieldValue As String = clientInfo.ExtraField(24) 'PRICING_RULES_LOCATION_INDEX
                        Try
                            ' The price book suffix starts empty and becomes the "H2009" constant
                            ' once GetQuestion returns; it becomes "H2015" when the answer
                            ' contains that text. If GetQuestion itself throws, the suffix stays
                            ' empty and only the bare "IsClientPriceBook" can match.
                            Dim Quest As Question = CSSharedFunctions.GetQuestion(Params.Window, qgUNITTYPE, qUNITTYPE_CLIENT_PRICEBOOK_SETTINGS)
                            STmpPriceBook = C_PRICEBOOK_PLATEAU_OUT
                            If Quest.CurrentStringValue.ToUpper.Contains("H2015") Then
                                STmpPriceBook = "H2015"
                            End If
                        Catch ex As Exception
                        End Try
                        If UCase(FunctionName) = UCase("IsClientPriceBook" + STmpPriceBook) Then
                            Return True
                        End If
                    End If
                ElseIf FunctionName.Contains("IsClientFrom") Then
                    ' The remaining suffix is upper-cased and compared with the region string as
                    ' it is returned. So "IsClientFromCA" matches only when the region helper
                    ' returns "CA" in upper case. Replace is case-sensitive here, so the prefix
                    ' must be written exactly.
                    Dim SClientRegionTmp As String = Replace(FunctionName, "IsClientFrom", "")
                    Return CSSharedFunctions.GetClientRegion(Params.Window) = SClientRegionTmp.ToUpper()
                ElseIf FunctionName.Contains("HasWeldedPVCUnits") Then
                    Return hasweldedpvcunits(Params.Window.ParentCommon)
                ElseIf FunctionName.Contains("HasNonRectangle") Then
                    Return CSSharedFunctions.HasNonRectangleShapes(Params.Window.ParentCommon)
                ElseIf FunctionName.Contains("IsNarrowSlab") Then
                    Return IsNarrowSlab(Params.Window)
                ElseIf FunctionName.Contains("IsSlabCallWidth") Then
                    ' ==== If the Slab is a Sliding Door - Slab Width Rules don't apply - 116224 
                    If Not (CSSharedFunctions.IsThisASliderDoor(Params.Window)) Then
                        ' The size text after the prefix is passed to the helper as it is. Any
                        ' exception returns False, and slider doors return False without calling
                        ' the helper; the height branch below follows the same rule.
                        Try
                            Dim SizeTmp As String = Replace(FunctionName, "IsSlabCallWidth", "")
                            Return IsSlabCallWidth(Params.Window, SizeTmp)
                        Catch ex As Exception
                            Return False
                        End Try
                    Else
                        Return False
                    End If
                ElseIf FunctionName.Contains("IsSlabCallHeight") Then
                    ' ==== If the Slab is a Sliding Door - Slab Width Rules don't apply - 116224 
                    If Not (CSSharedFunctions.IsThisASliderDoor(Params.Window)) Then
                        Try
                            Dim SizeTmp As String = Replace(FunctionName, "IsSlabCallHeight", "")
                            Return IsSlabCallHeight(Params.Window, SizeTmp)
                        Catch ex As Exception
                            Return False
                        End Try
                    Else
                        Return False
                    End If
                ElseIf FunctionName.ToUpper = "IsTexturedGlassAvailableBySize".ToUpper Then
                    If Not Params Is Nothing Then
                        If Not Params.Window Is Nothing Then
                            ' This is the only branch that checks Params itself before using it.
                            ' If Params or its window is Nothing, control falls through to the
                            ' base class.
                            Return IsTexturedGlassAvailableBySize(Params.Window)
                        End If
                    End If
                ElseIf FunctionName.Contains("IsAnyGlassDecorative") Then
                    ' ==== If the part is a Sliding Door - Nothing else matters 
                    If Not (CSSharedFunctions.IsThisASliderDoor(Params.Window)) Then
                        ' For slider doors, this branch and the next skip their check and fall
                        ' through to the base class.
                        Return IsAnyGlassDecorative(Params.Window.ParentWindowset)
                    End If
                ElseIf FunctionName.Contains("IsAnySlabNoble") Then
                    ' ==== If the part is a Sliding Door - Nothing else matters 
                    If Not (CSSharedFunctions.IsThisASliderDoor(Params.Window)) Then
                        Return IsAnySlabNoble(Params.Window.ParentWindowset)
                    End If
                ElseIf FunctionName.Contains("IsDirectSetMulledAsSidelite") Then
                    Return CSSharedFunctions.IsDirectSetMulledAsSidelite(Params.Window)
                ElseIf FunctionName.Contains("IsDirectSetMulledAsToplite") Then
                    ' ==== Needed for Keeping H3000 config 
                    Return CSSharedFunctions.IsDirectSetMulledAsToplite(Params.Window)
                ElseIf FunctionName.Contains("IsDirectSetMulledOnLeft") Then
                    ' ==== Needed for 4 Panel Bi-Fold configs 
                    If Params.Window.ProductType = ProductTypes.FGDoor AndAlso Params.Window.LeftMulls.Count > 0 Then
                        ' The four mull-side branches share one rule: the window must be an FGDoor
                        ' and have at least one mull on that side. Any other product type returns
                        ' False.
                        Return True
                    Else
                        Return False
                    End If
                ElseIf FunctionName.Contains("IsDirectSetMulledOnRight") Then
                    ' ==== Needed for 4 Panel Bi-Fold configs 
                    If Params.Window.ProductType = ProductTypes.FGDoor AndAlso Params.Window.RightMulls.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf FunctionName.Contains("IsDirectSetMulledOnTop") Then
                    ' ==== Needed for Toplite handles 
                    If Params.Window.ProductType = ProductTypes.FGDoor AndAlso Params.Window.TopMulls.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf FunctionName.Contains("IsDirectSetMulledOnBottom") Then
                    ' === Not sure what this would be for
                    If Params.Window.ProductType = ProductTypes.FGDoor AndAlso Params.Window.BottomMulls.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf FunctionName.Contains("HasAnyMulledDSSidelites") Then
                    If Not Params.Window.ParentCommon Is Nothing Then
                        ' Returns True at the first window in the parent common that is direct-set
                        ' mulled as a sidelite. If none is, or the common is missing, control
                        ' falls through to the base class.
                        For Each tmpWindow As Window In Params.Window.ParentCommon.Windows
                            If CSSharedFunctions.IsDirectSetMulledAsSidelite(tmpWindow) = True Then
                                Return True
                            End If
                        Next
                    End If
                ElseIf FunctionName.Contains("IsOutswingAvailable") Then
                    'Added 5/5/2010 to fix defect 85680
                    ' ==== If the part is a Sliding Door - Nothing else matters 
                    If Not (CSSharedFunctions.IsThisASliderDoor(Params.Window)) Then
                        Try
                            ' Exceptions from the outswing helper return False, while slider doors
                            ' skip the helper and fall through to the base class.
                            Return IsOutswingAvailable(Params.Window)
                        Catch ex As Exception
                            Return False
                        End Try
                    End If
                ElseIf FunctionName.Contains("ConfigHasTransom") Then
                    ' === Updated to look at Common - 122216
                    Dim transompart As Boolean = False
                    Try
                        ' Walks every window in every windowset of the parent common, cast as
                        ' VSACommon, and sets the flag if any window is a transom. A failed cast
                        ' or another exception is swallowed, and the flag is returned as it
                        ' stands, which may already be True.
                        If Not Params.Window.ParentCommon Is Nothing AndAlso Not CType(Params.Window.ParentCommon, VSACommon).WindowSets Is Nothing Then
                            For Each tmpWS As Windowset In CType(Params.Window.ParentCommon, VSACommon).WindowSets
                                If Not tmpWS Is Nothing Then
                                    For Each tmpwindow As Window In tmpWS.Windows
                                        If IsTransom(tmpwindow) Then
                                            transompart = True
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        'Do Nothing
                    End Try
                    Return transompart
                ElseIf FunctionName.Contains("IsSliderBaseWidth") Then
                    If CSSharedFunctions.IsThisASliderDoor(Params.Window) Then
                        ' The dimension name follows the prefix, with every "P" turned into "-";
                        ' for example, "IsSliderBaseWidth60P80" passes "60-80". Base and exact
                        ' checks use different helpers, and non-slider windows fall through to the
                        ' base class.
                        Dim DimilabName As String = FunctionName.Replace("IsSliderBaseWidth", "").Replace("P", "-")
                        Return IsSliderBaseWidth(Params.Window, DimilabName, "Call Width", qDIMENSION__FRAME_WIDTH)
                    End If
                ElseIf FunctionName.Contains("IsSliderExactWidth") Then
                    If CSSharedFunctions.IsThisASliderDoor(Params.Window) Then
                        Dim DimilabName As String = FunctionName.Replace("IsSliderExactWidth", "").Replace("P", "-")
                        Return IsSliderExactWidth(Params.Window, DimilabName, "Call Width", qDIMENSION__FRAME_WIDTH)
                    End If
                ElseIf FunctionName.Contains("IsSliderBaseHeight") Then
                    ' ==== Same Logic for Heights - reference DimilabName
                    If CSSharedFunctions.IsThisASliderDoor(Params.Window) Then
                        Dim DimilabName As String = FunctionName.Replace("IsSliderBaseHeight", "").Replace("P", "-")
                        ' Heights reuse the width helpers, passing "Call Height" and the frame
                        ' height question in place of the width ones.
                        Return IsSliderBaseWidth(Params.Window, DimilabName, "Call Height", qDIMENSION__FRAME_HEIGHT)
                    End If
                ElseIf FunctionName.Contains("IsSliderExactHeight") Then
                    ' ==== Same Logic for Heights - reference DimilabName
                    If CSSharedFunctions.IsThisASliderDoor(Params.Window) Then
                        Dim DimilabName As String = FunctionName.Replace("IsSliderExactHeight", "").Replace("P", "-")
                        Return IsSliderExactWidth(Params.Window, DimilabName, "Call Height", qDIMENSION__FRAME_HEIGHT)
                    End If
                ElseIf FunctionName.Contains("IsNumberWide") Then
                    Dim WideCheck As String = FunctionName.Replace("IsNumberWide", "")
                    Try
                        ' The suffix is converted to Double and compared with the windowset's
                        ' NumberWide, so "IsNumberWide3" is True for a set three units wide. A
                        ' suffix that does not convert, or a missing windowset, throws and falls
                        ' through to the base class.
                        Return Params.Window.ParentWindowset.NumberWide = CType(WideCheck, Double)
                    Catch ex As Exception
                    End Try
                ElseIf FunctionName.ToUpper = "IsFiberglassSlabMultipointReady".ToUpper Then
                    Try
                        ' The slab code is derived from the window and checked for multipoint
                        ' availability; the reinforcement branch below does the same with its own
                        ' helper.
                        Dim codeToCheck As String = GetFiberglassSlabCode(Params.Window)
                        Dim result As Boolean = IsFiberglassSlabMultipointAvailable(codeToCheck)
                        Return result
                    Catch ex As Exception
                    End Try
                Else
                    ' These nested Else/If blocks continue the exact, case-insensitive name
                    ' checks. Each one catches exceptions and then falls through to the base
                    ' class.
                    If FunctionName.ToUpper = "IsFiberglassSlabReinforcementReady".ToUpper Then
                        Try
                            Dim codeToCheck As String = GetFiberglassSlabCode(Params.Window)
                            Dim result As Boolean = IsFiberglassSlabReinforcementAvailable(codeToCheck)
                            Return result
                        Catch ex As Exception
                        End Try
                    Else
                        If FunctionName.ToUpper = "isStandardQuickShipDSAvailable".ToUpper Then
                            Try
                                ' The second argument, True, is passed to the helper as given.
                                Return isStandardQuickShipDSAvailable(Params.Window, True)
                            Catch ex As Exception
                            End Try
                        Else
                            If FunctionName.ToUpper = "IsJambDepthLessThanSillDepth".ToUpper Then
                                Try
                                    Return CSSharedFunctions.IsJambDepthLessThanSillDepth(Params.Window)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    End If
                End If
        End If

        ' Reached by every name that no branch matched, and by every branch that ended without
        ' returning, such as after a failed lookup, a swallowed exception or a condition that was
        ' not met.
        Return MyBase.CustomCondition(FunctionName, Params)
    End Function
End Class
