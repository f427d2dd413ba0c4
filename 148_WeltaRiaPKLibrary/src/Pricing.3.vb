' Evaluates the named pricing conditions for door and window configurations by matching the
' condition name passed to CustomCondition, first against exact names in a Select Case and then
' against prefixes or substrings that carry a parameter inside the name. Checks read the shared
' m_Common configuration (windows, mulls, window sets, price mods), the window in the parameter
' object, and clientInfo. Any name that is not matched, or whose branch finishes without
' returning, is passed on to the base class's CustomCondition. GetNumberOfCustomColor gathers
' color-match descriptions from every window's color and grille questions and from the frame
' accessories group, then returns how many distinct ones there are.
Option Strict Off
Option Explicit On

Imports ZALDETIA.CommonLibrary
Imports WeltaRia.DataAccessInterface

Partial Public Class Pricing
     Inherits GeneratedScript_Pricing

#Region "Global Variables"


#End Region


#Region "Custom Conditions"
    ''' <summary>
    ''' Resolves one condition by name, returning True or False. Exact names are tried first, then
    ''' the If/ElseIf chain after End Select. The chain tests with Contains or StartsWith, so the
    ''' first branch whose pattern appears anywhere in the name takes it. A Select Case branch that
    ''' does not return drops into that chain and then into MyBase.CustomCondition.
    ''' </summary>
    Protected Overrides Function CustomCondition(ByVal FunctionName As String, ByVal Params As NonCS_Pricing.CustomPricingConditionParam) As Boolean

        ' Exact-name conditions. Several branches loop over m_Common.Windows and return on the
        ' first window only. With an empty collection they fall through to the chain below.
        Select Case FunctionName
            Case "ProductConfigurationIsStandard"
                ' The window passed in is checked first. If it is missing or not standard, any
                ' standard window in the whole configuration still makes the condition true.
                If Params.Window IsNot Nothing AndAlso Params.Window.ProductConfiguration = ProductConfigurations.Standard Then
                    Return True
                Else
                    For Each w As Window In m_Common.Windows
                        If w.ProductConfiguration = ProductConfigurations.Standard Then
                            Return True
                        End If
                    Next
                End If

            ' Looks at the "Operation / Venting" answer in each window's "Unit Type" group. A
            ' window lacking the group or the question is skipped.
            Case "ConfigurationContainsDirectSetSidelite"
                '6/26/2012: VSCM-1188 For IVE door sidelites
                For Each w As Window In m_Common.Windows
                    ' Reset on each window so a question found for an earlier window is not
                    ' reused.
                    Dim ques As Question = Nothing
                    Dim qg As QuestionGroup = w.QuestionGroups("Unit Type")
                    If qg IsNot Nothing Then ques = qg.Questions("Operation / Venting")
                    If ques IsNot Nothing AndAlso ques.CurrentAnswerBackendName = "Direct Set Sidelite" Then
                        Return True
                    End If
                Next

            Case "ProductisFieldMull"
                For Each oMull As Mull In m_Common.Mulls
                    If oMull.MullType = MullTypes.FieldMull Then
                        Return True
                    End If
                Next

            ' A transom counts here only when its shape is anything other than a rectangle. The
            ' next case is the exact complement, for rectangular transoms.
            Case "ConfigurationContainsTransomShape"
                For Each w As Window In m_Common.Windows
                    If w.ProductType = ProductTypes.Transom And w.WindowType <> WindowTypes.Rectangle Then
                        Return True
                    End If
                Next

            Case "ConfigurationContainsTransomRectangle"
                For Each w As Window In m_Common.Windows
                    If w.ProductType = ProductTypes.Transom And w.WindowType = WindowTypes.Rectangle Then
                        Return True
                    End If
                Next


            Case "ConfigurationContainsQuadSlider"
                For Each w As Window In m_Common.Windows
                    If w.ProductType = ProductTypes.Quadslider Then
                        Return True
                    End If
                Next

            ' Empty branch, so this name goes on to the chain below and then to the base class.
            Case "IsSpecialSituation"

            Case "IsSlabStock"
                If Params.Window Is Nothing = False Then
                    Return IsSlabStock(Params.Window)
                End If
            Case "IsSlabStock2015"
                If Params.Window IsNot Nothing Then
                    Return IsSlabStock2015(Params.Window)
                End If
            Case "IsFullSideliteWithFixedSizeDecorativeGlass"
                If Params.Window IsNot Nothing Then
                    Return IsFullSideliteWithFixedSizeDecorativeGlass(Params.Window)
                End If
            Case "HasBookingTerms"
                Return HasBookingTerms(m_Common)
            '8/2/2012 VSNA-4141
            Case "IsSillWithHorn"
                If m_Common.Windows IsNot Nothing Then
                    For Each win As Window In m_Common.Windows
                        Return IsSillWithHorn(win)
                    Next
                End If

            ' Same first-window-only pattern as IsSillWithHorn, using the 2015 variant.
            Case "IsSillWithHorn2015"
                If m_Common.Windows IsNot Nothing Then
                    For Each win As Window In m_Common.Windows
                        Return IsSillWithHorn2015(win)
                    Next
                End If
            Case "IsAllPVCSill"
                If Params.Window IsNot Nothing Then
                    Return IsAllPVCSill(Params.Window)
                End If
            ' Also evaluates only the first window.
            Case "IsFrameExtended"
                If m_Common.Windows IsNot Nothing Then
                    For Each win As Window In m_Common.Windows
                        Return IsFrameExtended(win)
                    Next
                End If

            ' Unlike the neighbouring cases, this scans all windows and is true if any window uses
            ' a full panel.
            Case "IsUsingFullPanel"
                If m_Common.Windows IsNot Nothing Then
                    Dim blnCustomSlabUseFullPanel As Boolean = False
                    For Each win As Window In m_Common.Windows
                        If CustomSlabUseFullPanel(win) = True Then
                            blnCustomSlabUseFullPanel = True
                        End If
                    Next
                    Return blnCustomSlabUseFullPanel
                End If


            ' Evaluates only the first window.
            Case "IsSillExtended"
                If m_Common.Windows IsNot Nothing Then
                    For Each win As Window In m_Common.Windows
                        Return IsSillExtended(win)
                    Next
                End If
            Case "IsPreferedSelection"
                If Params.Window IsNot Nothing Then
                    Return IsPreferedSelection(Params.Window)
                End If

            ' True only when the grille division type of the passed window is exactly "Typical".
            ' Otherwise it drops through to the chain.
            Case "IsTypicalGrillePattern"
                If Params IsNot Nothing Then
                    If Params.Window IsNot Nothing Then
                        If GetGrillDivisionType(Params.Window) = "Typical" Then
                            Return True
                        End If
                    End If
                End If
            ' Quantity stays 0 when there is no library object or quote, so the condition is then
            ' false. For example, 3 doors gives false and 4 gives true.
            Case "HasNuanceMinimumQuantity4"
                Dim iQty As Integer = 0
                If Me.LibraryObject IsNot Nothing AndAlso Me.LibraryObject.Quote IsNot Nothing Then iQty = Me.LibraryObject.Quote.TotalNumberOfDoorsInConfigurator
                If iQty >= 4 Then Return True
            ' Params.Window is handed over as is, without a null check.
            Case "IsDirectSetMulledAsSidelite"
                Return CSSharedFunctions.IsDirectSetMulledAsSidelite(Params.Window)

        End Select
        ' Color-uniformity conditions. The suffix selects which products count. The "_SGMS" suffix
        ' must be tested before "_Slab", because each is matched with Contains. With neither
        ' suffix the product list stays empty.
        If FunctionName.Contains("IsProductOneColor") AndAlso m_Common.WindowSets IsNot Nothing Then
            Dim productList As New List(Of String)
            If FunctionName.Contains("IsProductOneColor_SGMS") Then
                productList.Add("Slab")
                productList.Add("Glass Moulding")
                productList.Add("Sweep")
            ElseIf FunctionName.Contains("IsProductOneColor_Slab") Then
                productList.Add("Slab")
            End If
            ' "CompareEI" is checked before "Exterior" and "Interior", so a name containing it
            ' always compares the two sides.
            If FunctionName.Contains("CompareEI") Then
                Dim extColorList As List(Of String) = getColorList(m_Common.WindowSets, DoorSideEnum.EXTERIOR, productList)
                Dim intColorList As List(Of String) = getColorList(m_Common.WindowSets, DoorSideEnum.INTERIOR, productList)
                ' When either side has no colors the condition is true. Otherwise the two lists
                ' must hold the same set of colors, checked both ways and ignoring duplicates. For
                ' example, exterior {White, Black} and interior {Black, White} gives True, but
                ' adding Grey to exterior alone gives False.
                If extColorList.Count > 0 AndAlso intColorList.Count > 0 Then
                    For Each strColor As String In extColorList
                        If intColorList.Contains(strColor) = False Then Return False
                    Next
                    For Each strColor As String In intColorList
                        If extColorList.Contains(strColor) = False Then Return False
                    Next
                    Return True
                Else
                    Return True
                End If
            ElseIf FunctionName.Contains("Exterior") Then
                ' True when the exterior has at most one distinct color entry among the selected
                ' products. No color at all also counts as true.
                Return getColorList(m_Common.WindowSets, DoorSideEnum.EXTERIOR, productList).Count <= 1
            ElseIf FunctionName.Contains("Interior") Then
                Return getColorList(m_Common.WindowSets, DoorSideEnum.INTERIOR, productList).Count <= 1
            Else
                Return getColorList(m_Common.WindowSets, DoorSideEnum.BOTH, productList).Count <= 1
            End If
        ElseIf FunctionName.Contains("IsSlabCallWidth") Then
            ' Transoms are excluded. The text after the prefix is passed as the panel dimension,
            ' so "IsSlabCallWidth36" passes "36".
            If Params.Window Is Nothing = False AndAlso Params.Window.ProductType <> ProductTypes.Transom Then
                Dim strPanelDimension As String = Replace(FunctionName, "IsSlabCallWidth", "")
                Return IsSlabCallWidth(Params.Window, strPanelDimension)
            End If

        ElseIf FunctionName.Contains("IsClientPriceBook") Then
            ' The name must equal "IsClientPriceBook" followed by the client's pricing extra
            ' field, compared without regard to case.
            Dim strBookName As String = ""
            If Me.clientInfo Is Nothing = False Then
                Dim strClientPriceBook As String = Me.clientInfo.ExtraField(ExtraFieldsEnum.Pricing)
                If Len(strClientPriceBook) > 0 Then
                    strBookName = strClientPriceBook
                End If
                If UCase(FunctionName) = UCase("IsClientPriceBook" & strBookName) Then
                    Return True
                End If
            End If
        ElseIf FunctionName.ToUpper.Contains("IsClientGroup".ToUpper) Then

            Dim strGroupName As String = ""
            If Me.clientInfo Is Nothing = False Then
                ' For price books 1 and 8 the client group may come from the configuration when no
                ' window was passed. All other price books read it from Params.Window directly.
                Select Case Params.PriceBookID
                    Case 1, 8
                        If Params.Window Is Nothing Then 'When pricing is run from quote level(Ex Window schedule) we need to go deeper to obtain the information
                            If m_Common IsNot Nothing Then
                                Dim strClientGroupTemp As String = ""
                                'We assume all windows have the same value for simplicity
                                strClientGroupTemp = CSSharedFunctions.GetClientGroup(m_Common.Windows(0))
                                If Len(strClientGroupTemp) > 0 Then
                                    strGroupName = strClientGroupTemp
                                End If
                            End If
                        Else 'Pricing has been run on each window
                            Dim strClientGroup As String = ""
                            strClientGroup = CSSharedFunctions.GetClientGroup(Params.Window)
                            If Len(strClientGroup) > 0 Then
                                strGroupName = strClientGroup
                            End If
                        End If
                    Case Else
                        Dim strClientGroup As String = ""

                        strClientGroup = CSSharedFunctions.GetClientGroup(Params.Window)
                        If Len(strClientGroup) > 0 Then
                            strGroupName = strClientGroup
                        End If

                End Select

                ' Case-insensitive match of the whole name against "IsClientGroup" plus the
                ' resolved group name.
                If UCase(FunctionName) = UCase("IsClientGroup" & strGroupName) Then
                    Return True
                End If
            End If
        ElseIf FunctionName.Contains("IsClientID") Then
            ' Everything after the prefix is the expected integration ID. For example,
            ' "IsClientID42" matches a client whose IntegrationID is "42" in any letter case.
            Dim strClientIDBRM As String = FunctionName.Replace("IsClientID", "")
            If Me.clientInfo Is Nothing = False Then
                Dim strClientID As String = Me.clientInfo.IntegrationID
                If UCase(strClientID) = UCase(strClientIDBRM) Then
                    Return True
                End If
            End If
        ElseIf FunctionName.Contains("IsClientRegion") Then
            'VSTS 23471 - Pricing Question for Pricing Region.
            Dim strClientRegion As String = FunctionName.Replace("IsClientRegion", "").Replace("[", "").Replace("]", "")
            ' clientInfo only gates the check. The region itself is read through the window.
            ' Square brackets are stripped from the name, so "IsClientRegion[West]" compares
            ' against "West".
            If Me.clientInfo IsNot Nothing Then
                Dim strClientRegionFromClientInfo As String = CSSharedFunctions.GetClientRegion(DirectCast(Params.Window, Window))
                If UCase(strClientRegionFromClientInfo) = UCase(strClientRegion) Then Return True
            End If

        ElseIf FunctionName.Contains("AllQAnsweredQG_") Then
            ' The group is matched by backend name with spaces removed, so
            ' "AllQAnsweredQG_UnitType" matches a group named "Unit Type". The result is False
            ' when no group matches.
            If Params.Window IsNot Nothing Then

                Dim bOneOrMoreQNotAnswered As Boolean = False
                Dim aWin As Window = DirectCast(Params.Window, Window)

                If aWin IsNot Nothing Then
                    Dim strQGBackEndName As String = FunctionName.Replace("AllQAnsweredQG_", "")

                    For Each oQGRCE As QuestionGroup In aWin.QuestionGroups
                        If oQGRCE IsNot Nothing AndAlso oQGRCE.BackendName.Replace(" ", "") = strQGBackEndName Then
                            If oQGRCE IsNot Nothing Then
                                ' Despite the variable's name, True here means every visible
                                ' question is answered. A later unanswered visible question sets
                                ' it back to False. Each matching group resets it, so the last
                                ' matching group decides.
                                bOneOrMoreQNotAnswered = True  'Assume all visible Q have been answered. 
                                For Each oQ As Question In oQGRCE.Questions
                                    'it is needed to look for unanswered visible Q in the Q group.
                                    If oQ IsNot Nothing AndAlso oQ.Visible = True Then
                                        'Special handling for Threshold Height Q which is a text field. it is needed to check the current value of -1
                                        If oQ.QuestionType = QuestionTypes.FloatingPoint Then
                                            ' Floating-point questions have no answer name, so a
                                            ' value of -1 marks them as unanswered.
                                            If oQ.CurrentFloatValue = -1 Then
                                                bOneOrMoreQNotAnswered = False
                                            End If
                                        ElseIf oQ.CurrentAnswerBackendName IsNot Nothing AndAlso oQ.CurrentAnswerBackendName.ToUpper = "UNANSWERED" Then
                                            bOneOrMoreQNotAnswered = False
                                        End If
                                    End If
                                Next
                            End If

                        End If
                    Next
                End If
                Return bOneOrMoreQNotAnswered

            End If
        ElseIf FunctionName.Contains("IsPModNotDefined_") Then
            ' The remainder of the name is the price-mod key to look up. It is matched against the
            ' unit price mods for this window's sequence number.
            Dim strPModBackEndNamewithProduct As String = FunctionName.Replace("IsPModNotDefined_", "")
            If m_lUnitPriceMods IsNot Nothing AndAlso Params.Window IsNot Nothing Then
                Dim aWin As Window = DirectCast(Params.Window, Window)
                Dim strProdType As String = aWin.ProductType.ToString
                ' The sequence number is offset by one before conversion to text, so SeqID 2 is
                ' looked up as "3".
                Dim strTempSeqID As String = (Params.Window.SeqID + 1)
                Return LookForPriceModValue(m_lUnitPriceMods, strPModBackEndNamewithProduct, strTempSeqID)
            End If

        ElseIf FunctionName.ToUpper.StartsWith("ISTOPLITEJAMB(") Then
            If Params.Window IsNot Nothing Then
                Dim position As Integer = 0
                Dim length As Integer = 0
                ' IndexOf is zero-based while Mid is one-based, so position + 2 is the first
                ' character after "(". For example, "ISTOPLITEJAMB(4.5|6)" has "(" at 13 and ")"
                ' at 19, and Mid(name, 15, 5) yields "4.5|6".
                position = FunctionName.IndexOf("(")
                length = FunctionName.IndexOf(")")

                ' A missing ")" gives -1, which fails the length > position test, so no parsing
                ' happens.
                If length <> 0 And position <> 0 And (length > position) = True Then
                    Dim StartValue As Single = 0
                    Dim EndValue As Single = 0
                    Dim strJambDepth As String = Mid(FunctionName, (position) + 2, length - position - 1)
                    If strJambDepth.Contains("|") Then
                        Dim strJambDepths() As String = strJambDepth.Split("|"c)
                        If strJambDepths.Length >= 2 Then

                            StartValue = Val(strJambDepths(0))
                            EndValue = Val(strJambDepths(1))

                            ' Val turns non-numeric text into 0, so a range whose bounds both
                            ' parse as zero is ignored. Bounds are inclusive: "4.5|6" accepts jamb
                            ' depths from 4.5 through 6.
                            If StartValue <> 0 Or EndValue <> 0 Then
                                Dim sOverallJambDepth As Single = GetSliderOverallJambDepth(Params.Window)
                                If sOverallJambDepth >= StartValue And sOverallJambDepth <= EndValue Then
                                    Return True
                                End If
                            End If
                        End If
                    Else
                        ' With no "|" the value must equal the overall jamb depth exactly.
                        If Val(strJambDepth) = GetSliderOverallJambDepth(Params.Window) Then
                            Return True
                        End If
                    End If
                End If
            End If
        ElseIf FunctionName.ToUpper.StartsWith("ISMINPKVER") Or FunctionName.ToUpper.StartsWith("ISMINDEVPKVER") Then
            ' Both prefixes are handled the same way. The number after the prefix is the minimum
            ' version. For example, "IsMinPKVer5" is true when PKVersion is 5 or more.
            If Params.Window IsNot Nothing Then
                Dim iPKVer As Integer = -1
                Try
                    If Params.Window.ParentCommon IsNot Nothing AndAlso Params.Window.ParentCommon.DataAccess IsNot Nothing Then
                        ' Any exception while reading the version leaves it at -1, which makes the
                        ' condition fall through to the base class.
                        iPKVer = Params.Window.ParentCommon.DataAccess.PKVersion
                    End If
                Catch ex As System.Exception
                    'do nothing
                End Try
                If iPKVer > 0 Then
                    ' A missing or non-numeric version suffix parses as 0 and never satisfies the
                    ' condition.
                    If Val(FunctionName.ToUpper.Replace("ISMINPKVER", "").Replace("ISMINDEVPKVER", "")) <> 0 AndAlso iPKVer >= Val(FunctionName.ToUpper.Replace("ISMINPKVER", "").Replace("ISMINDEVPKVER", "")) Then Return True
                End If
            End If
        ElseIf FunctionName.ToUpper.StartsWith("ISTOPLITEHEIGHT(") Then
            If Params.Window IsNot Nothing Then
                Dim position As Integer = 0
                Dim length As Integer = 0
                position = FunctionName.IndexOf("(")
                length = FunctionName.IndexOf(")")


                ' Parsed the same way as ISTOPLITEJAMB, but compared against the smaller of the
                ' frame width and frame height.
                If length <> 0 And position <> 0 And (length > position) = True Then
                    Dim StartValue As Single = 0
                    Dim EndValue As Single = 0
                    Dim strHeight As String = Mid(FunctionName, (position) + 2, length - position - 1)
                    If strHeight.Contains("|") Then
                        Dim strHeights() As String = strHeight.Split("|"c)
                        If strHeights.Length >= 2 Then

                            StartValue = Val(strHeights(0))
                            EndValue = Val(strHeights(1))

                            If StartValue <> 0 Or EndValue <> 0 Then

                                Dim fFrameWidth As Single = GetFrameDimension(Params.Window, "Frame Width")
                                Dim fFrameHeight As Single = GetFrameDimension(Params.Window, "Frame Height")
                                Dim fInitialCalculatedHeight As Single = 0.0

                                ' Takes the smaller frame dimension. For example, width 36 and
                                ' height 24 gives 24, which "ISTOPLITEHEIGHT(20|30)" accepts.
                                If fFrameWidth > fFrameHeight Then
                                    fInitialCalculatedHeight = fFrameHeight    'For SDL20 set for frame in Sliders, Determines if the height should be the frame height or the frame width
                                Else
                                    fInitialCalculatedHeight = fFrameWidth    'For SDL20 set for frame in Sliders, Determines if the height should be the frame height or the frame width
                                End If

                                If fInitialCalculatedHeight >= StartValue And fInitialCalculatedHeight <= EndValue Then
                                    Return True
                                End If
                            End If
                        End If
                    Else
                        '' If we only specify a height on the level
                        Dim fFrameWidth As Single = GetFrameDimension(Params.Window, "Frame Width")
                        Dim fFrameHeight As Single = GetFrameDimension(Params.Window, "Frame Height")
                        ' A single value must equal the smaller frame dimension exactly.
                        If Val(strHeight) = Math.Min(fFrameWidth, fFrameHeight) Then
                            Return True
                        End If
                    End If
                End If
            End If
        ElseIf FunctionName.StartsWith("Has") And FunctionName.EndsWith("SophisticaOptions") Then
            ' The number between "Has" and "SophisticaOptions" is the required option count. For
            ' example, "Has3SophisticaOptions" passes 3. A zero or non-numeric count falls through
            ' to the base class.
            Dim strNumberOptions As String = FunctionName.Replace("Has", "").Replace("SophisticaOptions", "")
            If Val(strNumberOptions) > 0 Then
                Return HasXDeluxeAdvantageOptions(m_CommonPriceMods, "Sophistica", CInt(Val(strNumberOptions)))
            End If

        ElseIf FunctionName.Contains("IsColSame") Then
            ' Compares interior and exterior color on the first window only, using the text after
            ' "IsColSame".
            For Each win As Window In m_Common.Windows
                Return IsSameColorInAndOut(win, FunctionName.Replace("IsColSame", ""))
            Next
        ElseIf FunctionName.Contains("IsIGLOOStockSize") Then
            ' The whole parameter object is passed, not just the window.
            Return IsIGLOOStockSize(Params)
        End If
        ' Reached for every name not resolved above, including matched branches whose checks did
        ' not return.
        Return MyBase.CustomCondition(FunctionName, Params)
    End Function

#Region "SA Generated Code for Reference"
    ''' <summary>
    ''' Counts distinct custom color-match texts across the configuration. The strColorMatchTxt
    ''' argument and the shared list arrColorMatchTexts go to every ValidateCustomColor call, each
    ''' pairing a color question with its description question. The unique entries are counted once
    ''' at the end.
    ''' </summary>
    Private Function GetNumberOfCustomColor(ByVal strColorMatchTxt As String) As Integer
        'Validate Custom Colors
        Dim aQGCF As QuestionGroup
        ' One list is shared by all windows and question pairs, so a text repeated across them is
        ' counted once by GetUniqueStringCount.
        Dim arrColorMatchTexts As New List(Of String)
        For Each oWin As Window In m_Common.Windows
            ' Windows without the color/finish group skip the color questions but still have their
            ' grille checked.
            aQGCF = oWin.QuestionGroups(qgCOLORFINISH)
            If Not aQGCF Is Nothing Then
                'Color match description Q
                ValidateCustomColor(aQGCF.Questions("Paint Color"), aQGCF.Questions("Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions(qCOLORFINISH_EXTERIORCOLOR), aQGCF.Questions("Exterior Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Exterior Frame Stopper Color"), aQGCF.Questions("Exterior Frame Stopper Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Exterior Frame Paint Colors"), aQGCF.Questions("Exterior Frame Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Exterior Slab Standard Color"), aQGCF.Questions("Exterior Slab Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Exterior Glass Moulding Paint Colors"), aQGCF.Questions("Exterior Glass Moulding Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Exterior Post Color"), aQGCF.Questions("Exterior Post Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Screen Color"), aQGCF.Questions("Screen Color Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions(qCOLORFINISH_INTERIORCOLOR), aQGCF.Questions("Interior Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Interior Frame Paint Colors"), aQGCF.Questions("Interior Frame Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Interior Slab Color"), aQGCF.Questions("Interior Slab Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Interior Glass Moulding Paint Colors"), aQGCF.Questions("Interior Glass Moulding Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Interior Post Color"), aQGCF.Questions("Interior Post Color Match Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Brickmould Paint Colors"), aQGCF.Questions("Brickmould Color Description"), strColorMatchTxt, arrColorMatchTexts)
                ValidateCustomColor(aQGCF.Questions("Security Bar Color"), aQGCF.Questions("Security Bar Color Description"), strColorMatchTxt, arrColorMatchTexts)
            End If
            'Grilleapp 'VSMA-7119	
            If oWin.Grilleapp IsNot Nothing AndAlso oWin.Grilleapp.Questions.Count > 0 Then
                ' Grille paint colors are included only when the window has a grille application
                ' with questions.
                ValidateCustomColor(oWin.Grilleapp.Questions("Painted Color"), oWin.Grilleapp.Questions("Painted Color Description"), strColorMatchTxt, arrColorMatchTexts)
            End If

        Next
        'Frame accessories
        aQGCF = m_Common.WrappingQuestionGroups("Frame Accessories")
        ' Frame accessories live in the configuration's wrapping question groups rather than on a
        ' window, so they are checked once after the loop.
        If aQGCF IsNot Nothing Then
            ValidateCustomColor(aQGCF.Questions("Exterior Frame Accessories Color"), aQGCF.Questions("Exterior Frame Accessories Color Description"), strColorMatchTxt, arrColorMatchTexts)
        End If

        Return GetUniqueStringCount(arrColorMatchTexts, Nothing)
    End Function
#End Region
#End Region
End Class
