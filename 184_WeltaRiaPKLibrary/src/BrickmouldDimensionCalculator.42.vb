' Fills still-unanswered window questions with default answers read from the Attributes table.
' Rows are chosen by the client's integration ID, by the client group and by a catch-all entry.
' Load_Custom_Defaulting builds and runs the query. For each row, ValidateWindowForPreferences
' checks whether the row's condition string fits the current window, and
' Load_Custom_Defaulting_Affect_Values applies the rows that fit. Conditions are cut into coded
' parts by the splitter and judged by the config parser, which passes slider size codes to
' Slider_code_validation and its SliderDiscount helpers. Those helpers compare the window's Call
' Width and Call Height answers.
Imports WeltaRia.CommonWebUI
Imports WeltaRia.CommonWebUI.WebUIParadigmPlus
Imports ZALDETIA.DynamicModelDoorPricing
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic
#Region "QuestionsAnswers Defaulting Process"

    ''' <summary>
    ''' Loads the default-answer rows for this window's client and applies each row whose condition
    ''' matches. It does nothing unless the client has a non-empty integration ID.
    ''' </summary>
    Private Sub Load_Custom_Defaulting(ByVal ow As WeltaRia.Window)

        Dim attr1 As String
        ' GroupID used in the query: 541 for each steel product type listed below, 468 for every
        ' other product type.
        Dim productType = 468
        Select Case ow.ProductType
            Case ProductTypes.HighCarbonSteel
                productType = 541
            Case ProductTypes.SignatureSteel
                productType = 541
            Case ProductTypes.SignatureSteelDD
                productType = 541
            Case ProductTypes.SignatureSteelESQ
                productType = 541
            Case ProductTypes.SignatureSteelSD
                productType = 541
            Case ProductTypes.SignatureSteelSEC
                productType = 541
            Case ProductTypes.ClassicSteel
                productType = 541

        End Select
        ' attr1 stays empty, and the method exits without querying, when the parent common object,
        ' its client info or the integration ID is missing.
        attr1 = ""
        Dim clientgroup = ""
        If Not ow.ParentCommon Is Nothing AndAlso Not ow.ParentCommon.clientInfo Is Nothing Then
            If ow.ParentCommon.clientInfo.IntegrationID IsNot Nothing Then
                ' Uppercased so that the C: key built below always uses upper case, whatever case
                ' the ID is stored in.
                attr1 = ow.ParentCommon.clientInfo.IntegrationID.ToUpper()
            End If
            clientgroup = CSSharedFunctions.GetClientGroup(ow)
        End If
        If attr1 <> "" Then
            Dim ds As DataTable = Nothing
            ' Selects the catch-all X:ANY rows and the rows keyed to this client as C:<integration
            ' ID>. Single quotes are doubled so the ID stays inside the SQL string literal.
            Dim sql = "select Attr1, Attr2,Attr3,AttrValue, fldDesc from Attributes where (GroupID = " + productType.ToString() + " AND Attr1 = 'X:ANY')" +
                " OR (GroupID = " + productType.ToString() + " AND Attr1 = 'C:" + attr1.Replace("'", "''") + "')"
            Dim additionalQuery = ""
            ' Client-group rows keyed G:<group> are added only when the group is not blank once
            ' spaces are removed and does not contain OTHER in any case.
            If Not clientgroup.ToUpper.Contains("OTHER") And clientgroup.Replace(" ", "") <> "" Then
                additionalQuery = " or (GroupID = " + productType.ToString() + " and attr1 = 'G:" + clientgroup.ToUpper.Replace("'", "''") + "')"
            End If
            sql += additionalQuery
            ' Sorting by Attr1 puts C: rows before G: rows before X:ANY rows. A default is written
            ' only into an unanswered question, so a client row beats a group row, which beats the
            ' catch-all, for the same question.
            sql += " order by Attr1 ASC, fldDesc ASC"
            FillAttributeDataset(sql, ds)
            If ds Is Nothing = False Then
                For Each dr As DataRow In ds.Rows
                    ' Column 2 (Attr3) holds the Group|Question|Answer target, and rows without
                    ' one are skipped. Column 1 (Attr2) is the condition string and column 3
                    ' (AttrValue) the parameter used by a Q:A condition.
                    If dr(2).ToString() <> "" Then
                        Dim defaultParams As String = ""
                        defaultParams = dr(3).ToString()
                        ' A whitespace-only parameter is treated as empty, so a Q:A marker in the
                        ' condition is then ignored.
                        If defaultParams.Replace(" ", "") = "" Then
                            defaultParams = ""
                        End If
                        If ValidateWindowForPreferences(ow, dr(1).ToString(), defaultParams) Then
                            Dim defaultvalue As String = ""
                            defaultvalue = dr(2).ToString()
                            Load_Custom_Defaulting_Affect_Values(ow, defaultvalue)
                        End If
                    End If

                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes one default answer into a question given as Group|Question|Answer, e.g. "G1|Q1|A1". A
    ''' string with any other number of pipe-separated parts changes nothing.
    ''' </summary>
    Private Function Load_Custom_Defaulting_Affect_Values(ByVal oW As WeltaRia.Window, ByVal QuestionString As String) As Boolean
        Dim result As Boolean = False
        Dim GroupStr = ""
        Dim QuestionStr = ""
        Dim AnswerStr = ""
        Dim Arr1() As String = QuestionString.Split("|")
        If Arr1.Length = 3 Then
            GroupStr = Arr1(0)
            QuestionStr = Arr1(1)
            AnswerStr = Arr1(2)
            ' The group and the question must both exist. The answer is then looked up by its key
            ' within that question.
            If oW.QuestionGroups.Item(GroupStr) IsNot Nothing AndAlso oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr) IsNot Nothing Then
                ' A question counts as unanswered when it has no current answer, or when its
                ' current answer's backend name is UNANSWERED, ignoring case and spaces. A real
                ' answer already chosen, whether by the user or by an earlier row, is never
                ' overwritten.
                If oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).CurrentAnswer Is Nothing Then
                    If oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).Answers.Item(AnswerStr) IsNot Nothing Then
                        ' Hidden answers are never assigned, even when the key matches.
                        If oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).Answers.Item(AnswerStr).Visible Then
                            oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).CurrentAnswer = oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).Answers.Item(AnswerStr)
                        End If
                    End If
                Else
                    If oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).CurrentAnswer.BackendName.ToUpper().Replace(" ", "") = "UNANSWERED" Then
                        If oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).Answers.Item(AnswerStr) IsNot Nothing Then
                            If oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).Answers.Item(AnswerStr).Visible Then
                                oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).CurrentAnswer = oW.QuestionGroups.Item(GroupStr).Questions(QuestionStr).Answers.Item(AnswerStr)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Judges one condition type against the window: C commodity, S series, P panel count, Z slider
    ''' sizes, W woodgrain, B branding and M door model. Any other type code returns False.
    ''' </summary>
    Private Function ValidateWindowForPreferencesConfigParser(ByVal ow As WeltaRia.Window, ByVal Config As String, ByVal ConfigType As String) As Boolean
        Dim result As Boolean = False
        Select Case ConfigType.ToUpper
            Case "C" 'COMMODITY
                ' Spaces are stripped and the list is wrapped in commas so Contains matches whole
                ' tokens only. E.g. "12, 13" becomes ",12,13,", so series 1 looks for ",1," and
                ' does not match inside 12 or 13.
                Config = "," & Config.Replace(" ", "") & ","
                Dim commoditytype = ""
                ' The commodity answer's backend name is mapped to a token. SPECIAL ORDER maps to
                ' SPECIALORDER, BUILDER to BUILDER, the text of the qCOMMODITY constant to PROMO,
                ' and PROMO PLUS to PROMOPLUS. The list itself is not uppercased, so its tokens
                ' must be stored in upper case.
                commoditytype = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qCOMMODITY).ToUpper()
                Select Case commoditytype.ToUpper()
                    Case "SPECIAL ORDER".ToUpper()
                        If Config.Contains(",SPECIALORDER,") Then
                            result = True
                        End If
                    Case "BUILDER".ToUpper()
                        If Config.Contains(",BUILDER,") Then
                            result = True
                        End If
                    Case qCOMMODITY.ToUpper()
                        If Config.Contains(",PROMO,") Then
                            result = True
                        End If
                    Case "PROMO PLUS".ToUpper()
                        If Config.Contains(",PROMOPLUS,") Then
                            result = True
                        End If
                End Select
            Case "S" ' Series
                Config = "," & Config.Replace(" ", "") & ","
                ' Series 16 never matches an S condition, whatever the list holds.
                If ow.SeriesID <> 16 Then
                    If Config.Contains("," & ow.SeriesID.ToString & ",") Then
                        result = True
                    End If
                End If
            Case "P" ' Panel
                Config = "," & Config.Replace(" ", "") & ","
                ' Double, triple and quad product types, plain or ESQ, match the DOUBLE, TRIPLE or
                ' QUAD token. Every other product type fails a P condition.
                Select Case ow.ProductType
                    Case ProductTypes.DoublePanel
                        If Config.Contains(",DOUBLE,") Then
                            result = True
                        End If
                    Case ProductTypes.DoublePanelESQ
                        If Config.Contains(",DOUBLE,") Then
                            result = True
                        End If
                    Case ProductTypes.TriplePanel
                        If Config.Contains(",TRIPLE,") Then
                            result = True
                        End If
                    Case ProductTypes.TriplePanelESQ
                        If Config.Contains(",TRIPLE,") Then
                            result = True
                        End If
                    Case ProductTypes.Quad
                        If Config.Contains(",QUAD,") Then
                            result = True
                        End If
                    Case ProductTypes.QuadESQ
                        If Config.Contains(",QUAD,") Then
                            result = True
                        End If
                End Select

            Case "Z" ' Slider
                ' Slider codes are split on commas without wrapping, and each code is checked on
                ' its own by Slider_code_validation. A single passing code is enough.
                Dim sliders = Config.Split(",")
                For x = 0 To sliders.Length - 1
                    If Slider_code_validation(ow, sliders(x).Replace(",", "")) Then
                        result = True
                    End If
                Next
            Case "W" ' Woodgrain
                Config = "," & Config.Replace(" ", "") & ","
                ' The window's woodgrain ID must appear as a whole token in the list.
                If Config.Contains("," & ow.WID.ToString & ",") Then
                    result = True
                End If
            Case "B" 'Branding
                Dim productbranding = ""
                ' The product branding backend name is uppercased but the list is not, so branding
                ' tokens only match when stored in upper case.
                productbranding = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE__PRODUCT_BRANDING).ToUpper()
                Config = "," & Config.Replace(" ", "") & ","
                If Config.Contains("," & productbranding & ",") Then
                    result = True
                End If
            Case "M"
                ' Series 13, 14 and 16 never match an M condition.
                If ow.SeriesID <> 14 And ow.SeriesID <> 13 And ow.SeriesID <> 16 Then
                    Dim currentdesign = ""
                    ' The Door Model answer in the Garden group is folded into one of four model
                    ' families: FULL, GARDEN, STYL or BLINDS. A design not listed leaves
                    ' targetmodel empty, and the condition fails.
                    currentdesign = CSSharedFunctions.GetAnswerBackendName(ow, "Garden", "Door Model").ToUpper()
                    Dim targetmodel = ""
                    Select Case currentdesign.ToUpper
                        Case "Full Glass".ToUpper
                            targetmodel = "FULL"
                        Case "Embossed".ToUpper
                            targetmodel = "GARDEN"
                        Case "Flat".ToUpper
                            targetmodel = "GARDEN"
                        Case "Round Top".ToUpper
                            targetmodel = "STYL"
                        Case "Cambered Top".ToUpper
                            targetmodel = "STYL"
                        Case "Prima".ToUpper
                            targetmodel = "FULL"
                        Case "Eclispe".ToUpper
                            targetmodel = "BLINDS"
                        Case "Select".ToUpper
                            targetmodel = "FULL"
                        Case "Impression".ToUpper
                            targetmodel = "BLINDS"
                        Case "Plus".ToUpper
                            targetmodel = "FULL"
                        Case "Pro".ToUpper
                            targetmodel = "BLINDS"
                        Case "Extra".ToUpper
                            targetmodel = "BLINDS"
                        Case "WS".ToUpper
                            targetmodel = "FULL"
                        Case "Deluxe".ToUpper
                            targetmodel = "BLINDS"
                    End Select
                    If targetmodel <> "" Then
                        ' Unlike the other types, the M list is uppercased, so its tokens match in
                        ' any case.
                        Config = "," & Config.Replace(" ", "").ToUpper & ","
                        If Config.Contains("," & targetmodel.ToUpper & ",") Then
                            result = True
                        End If
                    End If
                End If
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Returns True only when the parameter has exactly three pipe-separated parts, the group and
    ''' question exist, and the question's current answer backend name equals the third part
    ''' ignoring case but not spaces. A missing group or question, no current answer, or a different
    ''' answer all give False.
    ''' </summary>
    Private Function ValidateWindowForPreferencesHasParamaterAnswerSelected(ByVal ow As Window, ByVal ParamAnswer As String) As Boolean
        Dim returnvalue As Boolean = False
        Dim GroupStr = ""
        Dim QuestionStr = ""
        Dim AnswerStr = ""
        Dim Arr1() As String = ParamAnswer.Split("|")
        If Arr1.Length = 3 Then
            GroupStr = Arr1(0)
            QuestionStr = Arr1(1)
            AnswerStr = Arr1(2).ToUpper
            If ow.QuestionGroups.Item(GroupStr) IsNot Nothing Then
                If ow.QuestionGroups.Item(GroupStr).Questions(QuestionStr) IsNot Nothing Then
                    If ow.QuestionGroups.Item(GroupStr).Questions(QuestionStr).CurrentAnswer Is Nothing Then
                        returnvalue = False
                    Else
                        If ow.QuestionGroups.Item(GroupStr).Questions(QuestionStr).CurrentAnswer.BackendName.ToUpper = AnswerStr Then
                            returnvalue = True
                        Else
                            returnvalue = False
                        End If
                    End If
                End If
            End If
        Else
            returnvalue = False
        End If
        Return returnvalue
    End Function
    ''' <summary>
    ''' A condition string is a series of bracketed segments. Each segment holds CODE:value parts
    ''' that must all pass, and the whole string passes if any one segment passes. E.g. "[S:12,13
    ''' M:FULL][X:ANY]" passes for every window because its second segment is the catch-all.
    ''' </summary>
    Private Function ValidateWindowForPreferences(ByVal ow As Window, ByVal ConfigInput As String, Optional ByVal Parameters As String = "") As Boolean
        Dim ReturnValue As Boolean = False
        ' An empty or ANY condition sets True up front, and nothing below ever resets the result
        ' to False.
        If ConfigInput = "" Or ConfigInput = "ANY" Then
            ReturnValue = True
        End If
        Dim ra() As String
        ' Splitting "[A][B]" on "]" yields "[A", "[B" and a trailing empty piece. The empty piece
        ' adds no digits, so it never passes on its own.
        If ConfigInput.Contains("]") Then
            ra = ConfigInput.Split("]")
        Else
            ra = New String(0) {}
            ra(0) = ConfigInput
        End If
        For c = 0 To ra.Length - 1
            Dim tempConfig = ra(c)
            tempConfig = tempConfig.Replace("[", "").Replace("]", "")
            Dim tempSeries As String = ""
            Dim tempBranding As String = ""
            Dim tempZippers As String = ""
            Dim tempModel As String = ""
            Dim tempPanels As String = ""
            Dim tempParameters As String = ""
            Dim tempTurnKeys As String = ""
            Dim tempWoodgrain = ""
            Dim tempCommodoty = ""
            Dim tempprograms As String = ""
            ' Each code found in the segment, in any case, is cut out with the splitter. A code
            ' absent from the segment leaves its value empty and is not tested.
            If tempConfig.ToUpper.Contains("S:") Then
                tempSeries = ValidateWindowForPreferencesConfigSplitter(tempConfig, "S")
            End If
            If tempConfig.ToUpper.Contains("Z:") Then
                tempZippers = ValidateWindowForPreferencesConfigSplitter(tempConfig, "Z")
            End If
            If tempConfig.ToUpper.Contains("M:") Then
                tempModel = ValidateWindowForPreferencesConfigSplitter(tempConfig, "M")
            End If
            If tempConfig.ToUpper.Contains("W:") Then
                tempWoodgrain = ValidateWindowForPreferencesConfigSplitter(tempConfig, "W")
            End If
            If tempConfig.ToUpper.Contains("P:") Then
                tempPanels = ValidateWindowForPreferencesConfigSplitter(tempConfig, "P")
            End If
            If tempConfig.ToUpper.Contains("B:") Then
                tempBranding = ValidateWindowForPreferencesConfigSplitter(tempConfig, "B")
            End If
            If tempConfig.ToUpper.Contains("$:") Then
                tempprograms = ValidateWindowForPreferencesConfigSplitter(tempConfig, "$")
            End If
            If tempConfig.ToUpper.Contains("C:") Then
                tempCommodoty = ValidateWindowForPreferencesConfigSplitter(tempConfig, "C")
            End If
            ' A Q:A marker takes its Group|Question|Answer from the row's parameter, not from the
            ' segment text. Without a parameter the marker is ignored.
            If tempConfig.ToUpper.Contains("Q:A") And Parameters <> "" Then
                tempParameters = Parameters
            End If
            ' Each tested part appends "1" for pass or "0" for fail. E.g. a passing series and a
            ' failing model give "10", so the segment fails.
            Dim validationresult = ""
            ' Only a segment that is exactly X:ANY, ignoring case, counts as the catch-all.
            If tempConfig.ToUpper = "X:ANY" Then
                validationresult += "1"
            End If
            If tempSeries <> "" Then
                If ValidateWindowForPreferencesConfigParser(ow, tempSeries, "S") Then
                    validationresult += "1"
                Else
                    validationresult += "0"
                End If
            End If
            If tempZippers <> "" Then
                If ValidateWindowForPreferencesConfigParser(ow, tempZippers, "Z") Then
                    validationresult += "1"
                Else
                    validationresult += "0"
                End If
            End If
            If tempBranding <> "" Then
                If ValidateWindowForPreferencesConfigParser(ow, tempBranding, "B") Then
                    validationresult += "1"
                Else
                    validationresult += "0"
                End If
            End If
            If tempWoodgrain <> "" Then
                If ValidateWindowForPreferencesConfigParser(ow, tempWoodgrain, "W") Then
                    validationresult += "1"
                Else
                    validationresult += "0"
                End If
            End If
            If tempModel <> "" Then
                If ValidateWindowForPreferencesConfigParser(ow, tempModel, "M") Then
                    validationresult += "1"
                Else
                    validationresult += "0"
                End If
            End If
            If tempPanels <> "" Then
                If ValidateWindowForPreferencesConfigParser(ow, tempPanels, "P") Then
                    validationresult += "1"
                Else
                    validationresult += "0"
                End If
            End If
            If tempCommodoty <> "" Then
                If ValidateWindowForPreferencesConfigParser(ow, tempCommodoty, "C") Then
                    validationresult += "1"
                Else
                    validationresult += "0"
                End If
            End If
            If tempParameters <> "" Then
                If ValidateWindowForPreferencesHasParamaterAnswerSelected(ow, tempParameters) Then
                    validationresult += "1"
                Else
                    validationresult += "0"
                End If
            End If
            ' A $ program condition passes when the uppercased text of the client pricebook
            ' settings answer contains the program value anywhere as a substring. A missing parent
            ' common object or a blank answer fails it.
            If tempprograms <> "" Then
                If Not ow.ParentCommon Is Nothing Then
                    Dim questionUnitTypes As Question = CSSharedFunctions.GetQuestion(ow, qgUNITTYPE, qUNITTYPE_CLIENT_PRICEBOOK_SETTINGS)
                    Dim answerval As String = questionUnitTypes.CurrentStringValue.ToUpper
                    If answerval.Replace(" ", "") <> "" Then
                        If answerval.Contains(tempprograms.ToUpper) Then
                            validationresult += "1"
                        Else
                            validationresult += "0"
                        End If
                    Else
                        validationresult += "0"
                    End If
                Else
                    validationresult += "0"
                End If
            End If
            ' A segment with no recognised part leaves the digit string empty and does not pass.
            ' Once any segment passes, the result stays True through the remaining segments.
            If validationresult <> "" And validationresult.Contains("0") = False Then
                ReturnValue = True
            End If
        Next
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Returns the value after CODE: up to the next colon. The last two characters before that
    ''' colon are dropped, taken to be a separator and the next one-letter code. E.g. for "S:12,13
    ''' M:FULL", S gives start 0 and end 9, so Substring(2, 5) is "12,13". M has no later colon and
    ''' gets the rest, "FULL".
    ''' </summary>
    Private Function ValidateWindowForPreferencesConfigSplitter(ByVal config As String, ByVal ConfigCode As String) As String
        Dim result = ""
        If config.ToUpper.Contains(ConfigCode & ":") Then
            Dim startindex = config.ToUpper.IndexOf(ConfigCode & ":")
            Dim endindex = config.IndexOf(":", startindex + 2)
            If endindex > 0 Then
                result = config.Substring(startindex + 2, endindex - startindex - 4)
            Else
                result = config.Substring(startindex + 2)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Checks a slider size code of the form width#height against the window's current Call Width
    ''' and Call Height answers. Each side is ALL, a single bound such as F4-0, or two bounds joined
    ''' by &amp;. A code without # must be exactly ALL.
    ''' </summary>
    Private Function Slider_code_validation(ByVal oW As Window, ByVal Code As String) As Boolean
        Dim returnvalue As Boolean = False
        Dim returnboolean As Boolean = True
        If Not oW Is Nothing Then
            If Code.Contains("#") Then 'Config
                ' Any & in the code sends both sides through the range branch. There each side may
                ' still be ALL, a single bound or a two-bound range.
                If Code.Contains("&") Then 'has and's two ranges need to be resolved
                    'width
                    Dim widthFrom = ""
                    Dim widthTo = ""
                    Dim arra = Code.Split("#")
                    If arra.Length >= 2 Then
                        widthFrom = arra(0).Replace(" ", "")
                        widthTo = arra(1).Replace(" ", "")
                        If widthFrom <> "" And widthTo <> "" Then
                            If widthFrom.Contains("&") Then 'width
                                Dim param = widthFrom.Split("&")
                                If param.Length = 2 Then
                                    Dim ComparisonOp1 As String = ""
                                    Dim ComparisonOp2 As String = ""
                                    Dim dimSliderTo As String = ""
                                    Dim DimSliderToCode As String = ""
                                    Dim dimSliderFrom As WeltaRia.Answer = Nothing
                                    Dim destSliderFrom As WeltaRia.Answer = Nothing
                                    Dim currentSlider As WeltaRia.Answer = Nothing

                                    ' Each bound is an operator letter followed by a size code.
                                    ' E.g. "E4-0" is operator E with code 4-0.
                                    ComparisonOp1 = param(0).Substring(0, 1)
                                    DimSliderToCode = SliderDiscountGetSliderDimensionCode(param(0))
                                    ComparisonOp2 = param(1).Substring(0, 1)
                                    dimSliderTo = SliderDiscountGetSliderDimensionCode(param(1))

                                    ' An E on the lower bound becomes F (>=) and an E on the upper
                                    ' bound becomes D (<=). So "E3-0&E5-0" means 3-0 up to 5-0
                                    ' inclusive, not two equalities that could not both hold.
                                    If ComparisonOp1 = "E" Then
                                        ComparisonOp1 = "F"
                                    End If
                                    If ComparisonOp2 = "E" Then
                                        ComparisonOp2 = "D"
                                    End If
                                    ' Both bound sizes must be found among the visible Call Width
                                    ' answers, and the window must have a current width. Otherwise
                                    ' the width side fails.
                                    destSliderFrom = SliderDiscountFindDoorDimensionAnswer(oW, "Call Width", DimSliderToCode)
                                    dimSliderFrom = SliderDiscountFindDoorDimensionAnswer(oW, "Call Width", dimSliderTo)
                                    currentSlider = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")
                                    If Not dimSliderFrom Is Nothing And Not destSliderFrom Is Nothing And Not currentSlider Is Nothing Then
                                        ' Both comparisons must hold. The empty Then branch leaves
                                        ' the result as it is.
                                        If SliderDiscountAnswerEvaluation(ComparisonOp1, currentSlider, destSliderFrom) = True And SliderDiscountAnswerEvaluation(ComparisonOp2, currentSlider, dimSliderFrom) = True Then
                                        Else
                                            returnboolean = False
                                        End If
                                    Else
                                        returnboolean = False
                                    End If
                                Else
                                    returnboolean = False
                                End If
                            ElseIf widthFrom.ToUpper = "ALL" Then
                                ' A width side of ALL only requires that some width answer is
                                ' chosen.
                                Dim currentSliderBegin As WeltaRia.Answer = Nothing
                                currentSliderBegin = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")
                                If currentSliderBegin Is Nothing Then
                                    returnboolean = False
                                End If
                            Else 'only one range
                                Dim ComparisonOp1 As String = ""
                                Dim dimSliderFromCode As String = ""
                                Dim dimSliderFrom As WeltaRia.Answer = Nothing
                                Dim currentSliderBegin As WeltaRia.Answer = Nothing


                                ' A single width bound compares the current width with the one
                                ' size named by the code, using its operator letter.
                                ComparisonOp1 = widthFrom.Substring(0, 1)
                                dimSliderFromCode = SliderDiscountGetSliderDimensionCode(widthFrom)

                                dimSliderFrom = SliderDiscountFindDoorDimensionAnswer(oW, "Call Width", dimSliderFromCode)
                                currentSliderBegin = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")

                                If Not dimSliderFrom Is Nothing And Not currentSliderBegin Is Nothing Then
                                    If SliderDiscountAnswerEvaluation(ComparisonOp1, currentSliderBegin, dimSliderFrom) = False Then
                                        returnboolean = False
                                    End If

                                Else
                                    returnboolean = False
                                End If


                            End If

                            'height
                            If widthTo.Contains("&") Then
                                ' The height side repeats the width logic against the Call Height
                                ' question.
                                Dim param = widthTo.Split("&")
                                If param.Length = 2 Then
                                    Dim ComparisonOp1 As String = ""
                                    Dim ComparisonOp2 As String = ""
                                    Dim dimSliderTo As String = ""
                                    Dim DimSliderToCode As String = ""
                                    Dim dimSliderFrom As WeltaRia.Answer = Nothing
                                    Dim destSliderFrom As WeltaRia.Answer = Nothing
                                    Dim currentSlider As WeltaRia.Answer = Nothing

                                    ComparisonOp1 = param(0).Substring(0, 1)
                                    DimSliderToCode = SliderDiscountGetSliderDimensionCode(param(0))
                                    ComparisonOp2 = param(1).Substring(0, 1)
                                    dimSliderTo = SliderDiscountGetSliderDimensionCode(param(1))

                                    If ComparisonOp1 = "E" Then
                                        ComparisonOp1 = "F"
                                    End If
                                    If ComparisonOp2 = "E" Then
                                        ComparisonOp2 = "D"
                                    End If
                                    destSliderFrom = SliderDiscountFindDoorDimensionAnswer(oW, "Call Height", DimSliderToCode)
                                    dimSliderFrom = SliderDiscountFindDoorDimensionAnswer(oW, "Call Height", dimSliderTo)
                                    currentSlider = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")
                                    If Not dimSliderFrom Is Nothing And Not destSliderFrom Is Nothing And Not currentSlider Is Nothing Then
                                        If SliderDiscountAnswerEvaluation(ComparisonOp1, currentSlider, destSliderFrom) = True And SliderDiscountAnswerEvaluation(ComparisonOp2, currentSlider, dimSliderFrom) = True Then
                                        Else
                                            returnboolean = False
                                        End If
                                    Else
                                        returnboolean = False
                                    End If
                                Else
                                    returnboolean = False
                                End If
                            ElseIf widthTo.ToUpper = "ALL" Then
                                Dim currentSliderBegin As WeltaRia.Answer = Nothing
                                currentSliderBegin = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")
                                If currentSliderBegin Is Nothing Then
                                    returnboolean = False
                                End If
                            Else 'only one range
                                Dim ComparisonOp1 As String = ""
                                Dim dimSliderFromCode As String = ""
                                Dim dimSliderFrom As WeltaRia.Answer = Nothing
                                Dim currentSliderBegin As WeltaRia.Answer = Nothing


                                ComparisonOp1 = widthTo.Substring(0, 1)
                                dimSliderFromCode = SliderDiscountGetSliderDimensionCode(widthTo)

                                dimSliderFrom = SliderDiscountFindDoorDimensionAnswer(oW, "Call Height", dimSliderFromCode)
                                currentSliderBegin = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")

                                If Not dimSliderFrom Is Nothing And Not currentSliderBegin Is Nothing Then
                                    If SliderDiscountAnswerEvaluation(ComparisonOp1, currentSliderBegin, dimSliderFrom) = False Then
                                        returnboolean = False
                                    End If

                                Else
                                    returnboolean = False
                                End If
                            End If

                        End If

                    End If

                Else 'singles
                    'width
                    Dim widthFrom = ""
                    ' Without &, each side is a single bound or ALL. E.g. "F4-0#D6-8" needs width
                    ' >= 4-0 and height <= 6-8.
                    Dim widthTo = ""
                    Dim arra = Code.Split("#")
                    If arra.Length >= 2 Then
                        widthFrom = arra(0).Replace(" ", "")
                        widthTo = arra(1).Replace(" ", "")
                        If widthFrom <> "" And widthTo <> "" Then

                            Dim ComparisonOp1 = ""

                            Dim dimSliderFromCode = ""
                            Dim dimSliderFrom As WeltaRia.Answer = Nothing
                            Dim currentSliderBegin As WeltaRia.Answer = Nothing

                            ' Both size lookups run even for a side written as ALL. Their results
                            ' are then unused for that side.
                            ComparisonOp1 = widthFrom.Substring(0, 1)
                            dimSliderFromCode = SliderDiscountGetSliderDimensionCode(widthFrom)
                            dimSliderFrom = SliderDiscountFindDoorDimensionAnswer(oW, "Call Width", dimSliderFromCode)
                            currentSliderBegin = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")

                            Dim ComparisonOp2 = ""

                            Dim dimSliderFromCode2 = ""
                            Dim dimSliderFrom2 As WeltaRia.Answer = Nothing
                            Dim currentSliderBegin2 As WeltaRia.Answer = Nothing

                            ComparisonOp2 = widthTo.Substring(0, 1)
                            dimSliderFromCode2 = SliderDiscountGetSliderDimensionCode(widthTo)
                            dimSliderFrom2 = SliderDiscountFindDoorDimensionAnswer(oW, "Call Height", dimSliderFromCode2)
                            currentSliderBegin2 = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")

                            If widthFrom.ToUpper = "ALL" Then
                                If currentSliderBegin Is Nothing Then
                                    returnboolean = False
                                End If
                            Else
                                ' A bound size not found among the visible answers fails the side.
                                ' A missing current answer fails inside the evaluation, which
                                ' returns False when either answer is Nothing.
                                If dimSliderFrom Is Nothing Then
                                    returnboolean = False

                                Else
                                    If SliderDiscountAnswerEvaluation(ComparisonOp1, currentSliderBegin, dimSliderFrom) = False Then
                                        returnboolean = False
                                    End If
                                End If
                            End If

                            If widthTo.ToUpper = "ALL" Then
                                If currentSliderBegin2 Is Nothing Then
                                    returnboolean = False
                                End If
                            Else
                                If dimSliderFrom2 Is Nothing Then
                                    returnboolean = False

                                Else
                                    If SliderDiscountAnswerEvaluation(ComparisonOp2, currentSliderBegin2, dimSliderFrom2) = False Then
                                        returnboolean = False
                                    End If
                                End If
                            End If

                        End If

                    Else
                        returnboolean = False
                    End If


                End If

            Else
                'dimension code
                If Code = "ALL" Then
                    ' Without #, the code must be exactly ALL. It passes only when both height and
                    ' width are answered, and any other code fails.
                    Dim currentSliderBegin As WeltaRia.Answer = Nothing
                    Dim currentsliderBegin2 As WeltaRia.Answer = Nothing
                    currentSliderBegin = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")
                    currentsliderBegin2 = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")
                    If currentSliderBegin Is Nothing Or currentsliderBegin2 Is Nothing Then
                        returnboolean = False
                    End If
                Else
                    returnboolean = False
                End If
            End If
        Else
            returnboolean = False
        End If
        ' returnboolean starts True and each failed check only clears it. The code therefore
        ' passes when no check failed.
        If returnboolean = True Then
            returnvalue = True
        End If
        Return returnvalue
    End Function
    ''' <summary>
    ''' Strips the operator letter from a bound, e.g. "F4-0" gives "4-0". ALL in any case gives
    ''' "ALL", and an empty string gives an empty result.
    ''' </summary>
    Private Function SliderDiscountGetSliderDimensionCode(ByVal x As String) As String
        Dim result = ""
        If x.Length > 0 Then
            If x.ToUpper = "ALL" Then
                result = "ALL"
            Else
                result = x.Substring(1)
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the current answer of the named dimension question. It returns Nothing when the
    ''' window, the question or its answer is missing.
    ''' </summary>
    Private Function SliderDiscountGetDoorDimensionAnswer(ByVal oW As Window, ByVal questionName As String) As WeltaRia.Answer
        Dim answer As WeltaRia.Answer = Nothing
        If Not oW Is Nothing Then
            If Not oW.Dimensions.Item(questionName) Is Nothing Then
                If Not oW.Dimensions.Item(questionName).CurrentAnswer Is Nothing Then
                    answer = oW.Dimensions.Item(questionName).CurrentAnswer
                End If
            End If
        End If
        Return answer
    End Function
    ''' <summary>
    ''' Finds the visible answer of a dimension question whose display name, reduced to a compact
    ''' size code, equals the given code. CUSTOM answers reduce to "C".
    ''' </summary>
    Private Function SliderDiscountFindDoorDimensionAnswer(ByVal oW As Window, ByVal questionname As String, ByVal BackEndName As String) As WeltaRia.Answer
        Dim answer As WeltaRia.Answer = Nothing

        ' Any exception ends the scan and returns whatever match was already held, or Nothing.
        Try
            If Not oW Is Nothing Then
                If Not oW.Dimensions.Item(questionname) Is Nothing Then
                    For Each a1 As WeltaRia.Answer In oW.Dimensions.Item(questionname).Answers
                        If a1.Visible Then
                            Dim cmp As String
                            cmp = ""
                            ' Drops the "(", the character just before it and everything after.
                            ' E.g. 4' 0" (48") keeps 4' 0".
                            If a1.DisplayName.Contains("(") Then
                                cmp = a1.DisplayName.Substring(0, a1.DisplayName.IndexOf("(") - 1)
                            Else
                                cmp = a1.DisplayName
                            End If
                            If a1.BackendName.Replace(" ", "").ToUpper = "CUSTOM" Then
                                cmp = "C"
                            Else
                                ' Double quotes and spaces are removed, so 4' 0" becomes 4'0.
                                cmp = cmp.Replace("""", "").Replace(" ", "")
                                ' A trailing apostrophe, as in 6', is dropped entirely, giving 6.
                                ' Any remaining apostrophe becomes a dash, so 4'0 gives 4-0.
                                If cmp.EndsWith("'") Then
                                    cmp = cmp.Replace("'", "")
                                End If
                                If cmp.Contains("'") Then
                                    cmp = cmp.Replace("'", "-")
                                End If
                            End If
                            ' The loop does not stop at a match, so the last matching visible
                            ' answer wins.
                            If cmp = BackEndName Then
                                answer = a1
                            End If
                        End If
                    Next
                End If
            End If
        Catch ee As Exception

        End Try

        Return answer
    End Function
    ''' <summary>
    ''' Compares the current dimension answer with a target answer using an operator letter. It
    ''' returns False when either answer is Nothing.
    ''' </summary>
    Private Function SliderDiscountAnswerEvaluation(ByVal EvalCode As String, ByVal CurrentAnswer As WeltaRia.Answer, ByVal DestAnswer As WeltaRia.Answer) As Boolean
        Dim returnvalue As Boolean = False
        If Not CurrentAnswer Is Nothing And Not DestAnswer Is Nothing Then
            ' A CUSTOM current size is not compared numerically. It passes only when the target is
            ' also CUSTOM, whatever the operator.
            Select Case CurrentAnswer.BackendName.Replace(" ", "").ToUpper
                Case "CUSTOM"
                    If DestAnswer.BackendName.Replace(" ", "").ToUpper = "CUSTOM" Then
                        returnvalue = True
                    End If
                Case Else
                    ' Only the first letter of the operator counts: C is <, D is <=, E is =, F is
                    ' >= and G is >. Any other letter gives False. E.g. a current value of 48 with
                    ' D against 60 passes.
                    Select Case EvalCode.ToUpper.Substring(0, 1)
                        Case "C"
                            If CurrentAnswer.FloatValue < DestAnswer.FloatValue Then
                                returnvalue = True
                            End If
                        Case "D"
                            If CurrentAnswer.FloatValue <= DestAnswer.FloatValue Then
                                returnvalue = True
                            End If
                        Case "E"
                            If CurrentAnswer.FloatValue = DestAnswer.FloatValue Then
                                returnvalue = True
                            End If
                        Case "F"
                            If CurrentAnswer.FloatValue >= DestAnswer.FloatValue Then
                                returnvalue = True
                            End If
                        Case "G"
                            If CurrentAnswer.FloatValue > DestAnswer.FloatValue Then
                                returnvalue = True
                            End If
                    End Select
            End Select
        End If
        Return returnvalue
    End Function
#End Region
End Class
