' Works out which slider discounts apply and adds client and price-modifier discounts to a quote
' held in a VSACommon. Slider_code_validation parses a "width#height" code and finds the slider
' window. It maps each code to a visible dimension answer through
' SliderDiscountFindDoorDimensionAnswer. It then compares that answer with the window's current
' answer through SliderDiscountAnswerEvaluation. Apply_PriceMod_Custom_Discounts turns
' "P|name|flags" available discounts into negative pricing modifiers. ApplyClientDiscounts reads
' percentage and money values from the windows' discounting questions and adds discount lines in a
' fixed order, measuring most buckets against the total minus the discounts that
' SumConfigurationDiscounts sums at that moment.
Imports WeltaRia

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

    'GLOBAL CONSTANTS

    ' for discount questions

#Region "Slider Code Validation"
    ''' <summary>
    ''' Returns True only when a slider window exists and every check named by Code holds. Code is
    ''' "width#height", and each half is one of three forms: "ALL" (a current answer only has to
    ''' exist), "&lt;op&gt;&lt;code&gt;" (one comparison) or
    ''' "&lt;op&gt;&lt;code&gt;&amp;&lt;op&gt;&lt;code&gt;" (a range). The op letter is read by
    ''' SliderDiscountAnswerEvaluation. A failed check sets myResult to False and checking carries
    ''' on, so the result is the AND of all checks.
    ''' </summary>
    Private Function Slider_code_validation(ByVal oC As WeltaRia.VSACommon, ByVal Code As String) As Boolean
        Dim ReturnValue As Boolean = False
        Dim myResult As Boolean = True
        ' Only the window picked by GetSliderMainWindow is examined, which is the last window of a
        ' slider product type.
        Dim oW As WeltaRia.Window = GetSliderMainWindow(oC)
        If oW IsNot Nothing Then
            ' A code without "#" passes only when it is exactly "ALL"; anything else fails.
            If Code.Contains("#") Then
                ' An "&" anywhere picks this range-aware branch. The branch below it, taken when
                ' neither half has "&", is the only one that handles a current answer with a
                ' negative FloatValue.
                If Code.Contains("&") Then
                    Dim value_width As String = ""
                    Dim value_height As String = ""
                    ' Text after a second "#" is ignored, and spaces are stripped from each half,
                    ' so "F 36" reads as "F36".
                    Dim width_part As String() = Code.Split(New Char() {"#"c})
                    If width_part.Length >= 2 Then
                        value_width = width_part(0).Replace(" ", "")
                        value_height = width_part(1).Replace(" ", "")
                        If value_width <> "" And value_height <> "" Then
                            '***************** width value **********************
                            If value_width.Contains("&") Then
                                Dim w_part As String() = value_width.Split(New Char() {"&"c})
                                If w_part.Length = 2 Then
                                    ' Each bound splits into its first character (the operator)
                                    ' and the rest (the display code), e.g. "E36" gives "E" and
                                    ' "36".
                                    Dim operator_Symbol_left As String = w_part(0).Substring(0, 1)
                                    Dim currentAnswerCode_left As String = SliderDiscountGetSliderDimensionCode(w_part(0))
                                    Dim operator_Symbol_Right As String = w_part(1).Substring(0, 1)
                                    Dim currentAnswerCode_Right As String = SliderDiscountGetSliderDimensionCode(w_part(1))
                                    ' Inside a range an "E" bound becomes inclusive instead of
                                    ' exact: a left E turns into F (>=) and a right E into D (<=).
                                    ' Example: for "E36&E48" with a current width of 40, the
                                    ' checks are 40>=36 and 40<=48, so the width passes.
                                    If operator_Symbol_left = "E" Then operator_Symbol_left = "F"
                                    If operator_Symbol_Right = "E" Then operator_Symbol_Right = "D"

                                    ' Both bounds are resolved to visible Call Width answers by
                                    ' display code. The width check fails if either code matches
                                    ' no visible answer or the window has no current width.
                                    Dim currentAnswerLeft As WeltaRia.Answer = SliderDiscountFindDoorDimensionAnswer(oW, "Call Width", currentAnswerCode_left)
                                    Dim DestAnswerLeft As WeltaRia.Answer = SliderDiscountFindDoorDimensionAnswer(oW, "Call Width", currentAnswerCode_Right)
                                    Dim currentAnswer As WeltaRia.Answer = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")
                                    If currentAnswerLeft IsNot Nothing And DestAnswerLeft IsNot Nothing And currentAnswer IsNot Nothing Then
                                        ' Only the Else branch acts, so the width passes when both
                                        ' bound comparisons return True.
                                        If SliderDiscountAnswerEvaluation(operator_Symbol_left, currentAnswer, currentAnswerLeft) = True And SliderDiscountAnswerEvaluation(operator_Symbol_Right, currentAnswer, DestAnswerLeft) = True Then
                                        Else
                                            myResult = False
                                        End If
                                    Else
                                        myResult = False
                                    End If
                                Else
                                    myResult = False
                                End If
                            ElseIf value_width.ToUpper = "ALL" Then
                                ' For "ALL", having any current width is enough.
                                Dim currentAnswer As WeltaRia.Answer = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")

                                If currentAnswer Is Nothing Then
                                    myResult = False
                                End If
                            Else
                                ' A single bound keeps its letter as given, so "E" here means an
                                ' exact match on FloatValue.
                                Dim operator_Symbol As String = value_width.Substring(0, 1)
                                Dim CurrentAnswerCode As String = SliderDiscountGetSliderDimensionCode(value_width)
                                Dim currentAnswerLeft As WeltaRia.Answer = SliderDiscountFindDoorDimensionAnswer(oW, "Call Width", CurrentAnswerCode)
                                Dim currentAnswer As WeltaRia.Answer = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")
                                If currentAnswerLeft IsNot Nothing And currentAnswer IsNot Nothing Then
                                    If SliderDiscountAnswerEvaluation(operator_Symbol, currentAnswer, currentAnswerLeft) = False Then
                                        myResult = False
                                    End If
                                Else
                                    myResult = False
                                End If
                            End If
                            '********************* Height value ***********************************************
                            If value_height.Contains("&") Then
                                Dim h_part As String() = value_height.Split(New Char() {"&"c})
                                If h_part.Length = 2 Then
                                    Dim operator_Symbol_left As String = h_part(0).Substring(0, 1)
                                    Dim currentAnswerCode_left As String = SliderDiscountGetSliderDimensionCode(h_part(0))
                                    Dim operator_Symbol_Right As String = h_part(1).Substring(0, 1)
                                    Dim currentAnswerCode_Right As String = SliderDiscountGetSliderDimensionCode(h_part(1))
                                    If operator_Symbol_left = "E" Then operator_Symbol_left = "F"
                                    If operator_Symbol_Right = "E" Then operator_Symbol_Right = "D"

                                    Dim currentAnswerLeft As WeltaRia.Answer = SliderDiscountFindDoorDimensionAnswer(oW, "Call Height", currentAnswerCode_left)
                                    Dim DestAnswerLeft As WeltaRia.Answer = SliderDiscountFindDoorDimensionAnswer(oW, "Call Height", currentAnswerCode_Right)
                                    Dim currentAnswer As WeltaRia.Answer = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")
                                    If currentAnswerLeft IsNot Nothing And DestAnswerLeft IsNot Nothing And currentAnswer IsNot Nothing Then
                                        If SliderDiscountAnswerEvaluation(operator_Symbol_left, currentAnswer, currentAnswerLeft) = True And SliderDiscountAnswerEvaluation(operator_Symbol_Right, currentAnswer, DestAnswerLeft) = True Then
                                        Else
                                            myResult = False
                                        End If
                                    Else
                                        myResult = False
                                    End If
                                Else
                                    myResult = False
                                End If
                            ElseIf value_height.ToUpper = "ALL" Then
                                Dim currentAnswer As WeltaRia.Answer = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")

                                If currentAnswer Is Nothing Then
                                    myResult = False
                                End If
                            Else
                                Dim operator_Symbol As String = value_height.Substring(0, 1)
                                Dim CurrentAnswerCode As String = SliderDiscountGetSliderDimensionCode(value_height)
                                Dim currentAnswerLeft As WeltaRia.Answer = SliderDiscountFindDoorDimensionAnswer(oW, "Call Height", CurrentAnswerCode)
                                Dim currentAnswer As WeltaRia.Answer = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")
                                If currentAnswerLeft IsNot Nothing And currentAnswer IsNot Nothing Then
                                    If SliderDiscountAnswerEvaluation(operator_Symbol, currentAnswer, currentAnswerLeft) = False Then
                                        myResult = False
                                    End If
                                Else
                                    myResult = False
                                End If
                            End If
                        End If
                    End If
                Else
                    Dim value_Width As String = ""
                    Dim value_Height As String = ""
                    Dim tmp As String() = Code.Split(New Char() {"#"c})
                    If tmp.Length >= 2 Then
                        value_Width = tmp(0).Replace(" ", "")
                        value_Height = tmp(1).Replace(" ", "")
                        If value_Width <> "" And value_Height <> "" Then
                            '********* Width **************************
                            Dim operator_Symbol_left As String = value_Width.Substring(0, 1)
                            ' In this branch each half is either a single bound or "ALL", and
                            ' every operator keeps its meaning, including "E" as exact equality.
                            ' The width and height answers are both looked up before either half
                            ' is evaluated.
                            Dim currentAnswerCode_left As String = SliderDiscountGetSliderDimensionCode(value_Width)
                            Dim Width_currentAnswerLeft As WeltaRia.Answer = SliderDiscountFindDoorDimensionAnswer(oW, "Call Width", currentAnswerCode_left)
                            Dim Width_currentAnswer As WeltaRia.Answer = SliderDiscountGetDoorDimensionAnswer(oW, "Call Width")

                            '*********** Height ***********************
                            Dim operator_Symbol_Right As String = value_Height.Substring(0, 1)
                            Dim currentAnswerCode_Right As String = SliderDiscountGetSliderDimensionCode(value_Height)
                            Dim Height_currentAnswerLeft As WeltaRia.Answer = SliderDiscountFindDoorDimensionAnswer(oW, "Call Height", currentAnswerCode_Right)
                            Dim Height_currentAnswer As WeltaRia.Answer = SliderDiscountGetDoorDimensionAnswer(oW, "Call Height")
                            '****************** Evaluation *******************************
                            If value_Width.ToUpper = "ALL" Then
                                If Width_currentAnswer Is Nothing Then
                                    myResult = False
                                End If
                            Else
                                ' The width check fails when the bound code matches no visible
                                ' answer or the window has no current width.
                                If Width_currentAnswerLeft Is Nothing Or Width_currentAnswer Is Nothing Then
                                    myResult = False
                                ElseIf Width_currentAnswer.FloatValue < 0 Then
                                    '**************** get greater the answer (first Number greater answer) by Frame (using for OVW tube SDLs) ********************************
                                    Dim oW_FrameWidthFloatValue = CSSharedFunctions.GetDimensionAnswerFloatValue(oW, "Frame Width")
                                    Dim greaterAnswer As WeltaRia.Answer = Nothing
                                    ' Hidden answers are skipped. When FloatValues tie, the first
                                    ' answer found is kept because the replacement test is
                                    ' strictly less-than.
                                    For Each currentAnswer As WeltaRia.Answer In oW.Dimensions("Call Width").Answers
                                        If currentAnswer.Visible = True Then
                                            If currentAnswer.FloatValue >= oW_FrameWidthFloatValue Then
                                                If greaterAnswer Is Nothing OrElse currentAnswer.FloatValue < greaterAnswer.FloatValue Then
                                                    greaterAnswer = currentAnswer
                                                End If
                                            End If
                                        End If
                                    Next
                                    '***************************************************************************************************************************************************
                                    If greaterAnswer Is Nothing Then
                                        ' No visible answer reaches the frame width, so the width
                                        ' check fails.
                                        myResult = False
                                    Else
                                        If SliderDiscountAnswerEvaluation(operator_Symbol_left, greaterAnswer, Width_currentAnswerLeft) = False Then
                                            myResult = False
                                        End If
                                    End If
                                Else
                                    If SliderDiscountAnswerEvaluation(operator_Symbol_left, Width_currentAnswer, Width_currentAnswerLeft) = False Then
                                        myResult = False
                                    End If
                                End If
                            End If
                            If value_Height.ToUpper = "ALL" Then
                                If Height_currentAnswer Is Nothing Then
                                    myResult = False
                                End If
                            Else
                                If Height_currentAnswerLeft Is Nothing Or Height_currentAnswer Is Nothing Then
                                    myResult = False
                                ElseIf Height_currentAnswer.FloatValue < 0 Then
                                    '**************** get greater the answer (first Number greater answer) by Frame (using for OVW tube SDLs)************
                                    Dim oW_FrameHeightFloatValue = CSSharedFunctions.GetDimensionAnswerFloatValue(oW, "Frame Height")
                                    Dim greaterAnswer As WeltaRia.Answer = Nothing
                                    For Each currentAnswer As WeltaRia.Answer In oW.Dimensions("Call Height").Answers
                                        If currentAnswer.Visible = True Then
                                            If currentAnswer.FloatValue >= oW_FrameHeightFloatValue Then
                                                If greaterAnswer Is Nothing OrElse currentAnswer.FloatValue < greaterAnswer.FloatValue Then
                                                    greaterAnswer = currentAnswer
                                                End If
                                            End If
                                        End If
                                    Next
                                    '***************************************************************************************************************************
                                    If greaterAnswer Is Nothing Then
                                        myResult = False
                                    Else
                                        If SliderDiscountAnswerEvaluation(operator_Symbol_Right, greaterAnswer, Height_currentAnswerLeft) = False Then
                                            myResult = False
                                        End If
                                    End If
                                Else
                                    If SliderDiscountAnswerEvaluation(operator_Symbol_Right, Height_currentAnswer, Height_currentAnswerLeft) = False Then
                                        myResult = False
                                    End If
                                End If
                            End If
                        End If
                    Else
                        myResult = False
                    End If
                End If
            ElseIf Code = "ALL" Then
                If SliderDiscountGetDoorDimensionAnswer(oW, "Call Height") Is Nothing Or SliderDiscountGetDoorDimensionAnswer(oW, "Call Width") Is Nothing Then
                    myResult = False
                End If
            Else
                myResult = False
            End If
        Else
            ' With no slider window in the quote, every code fails.
            myResult = False
        End If

        If myResult = True Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Scans every window and keeps the last one whose ProductType is one of the four listed types,
    ''' so with several matches the later window wins. Returns Nothing when no window matches.
    ''' </summary>
    Private Function GetSliderMainWindow(ByVal oC As WeltaRia.VSACommon) As WeltaRia.Window
        Dim ReturnValue As WeltaRia.Window = Nothing
        For Each tmpWindow As WeltaRia.Window In oC.Windows
            If tmpWindow.ProductType = ProductTypes.Tackable_Panel_System Or tmpWindow.ProductType = ProductTypes.Temporary_Wall_System Or tmpWindow.ProductType = ProductTypes.POP_Up_Display Or tmpWindow.ProductType = ProductTypes.Demo_Slider_System Then
                ReturnValue = tmpWindow
            End If
        Next
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Strips the leading operator character: "F36" gives "36", "ALL" in any case gives "ALL", and
    ''' an empty string gives "". Callers read the operator from the first character separately.
    ''' </summary>
    Private Function SliderDiscountGetSliderDimensionCode(ByVal x As String) As String
        Dim ReturnValue As String = ""
        If x.Length > 0 Then
            If x.ToUpper = "ALL" Then
                ReturnValue = "ALL"
            Else
                ReturnValue = x.Substring(1)
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Returns the named dimension's current answer, or Nothing when the window, the dimension or
    ''' its current answer is missing.
    ''' </summary>
    Private Function SliderDiscountGetDoorDimensionAnswer(ByVal oW As WeltaRia.Window, ByVal questionName As String) As WeltaRia.Answer
        Dim ReturnValue As WeltaRia.Answer = Nothing
        If oW IsNot Nothing Then
            If oW.Dimensions.Item(questionName) IsNot Nothing Then
                If oW.Dimensions.Item(questionName).CurrentAnswer IsNot Nothing Then
                    ReturnValue = oW.Dimensions.Item(questionName).CurrentAnswer

                End If
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Finds a visible answer of the dimension whose normalized display name equals BackEndName,
    ''' the code taken from the slider code. Any exception ends the search and returns whatever
    ''' matched before it, or Nothing.
    ''' </summary>
    Private Function SliderDiscountFindDoorDimensionAnswer(ByVal oW As WeltaRia.Window, ByVal questionname As String, ByVal BackEndName As String) As WeltaRia.Answer
        Dim ReturnValue As WeltaRia.Answer = Nothing
        Try
            If oW IsNot Nothing AndAlso oW.Dimensions(questionname) IsNot Nothing Then
                For Each theAnswer As WeltaRia.Answer In oW.Dimensions(questionname).Answers
                    If theAnswer.Visible = True Then
                        Dim DisplayName As String = ""
                        ' Cuts the name one character before "(", so a name with a space before
                        ' the parenthesis, such as "36 (A)", becomes "36".
                        If theAnswer.DisplayName.Contains("(") Then
                            DisplayName = theAnswer.DisplayName.Substring(0, theAnswer.DisplayName.IndexOf("(") - 1)
                        Else
                            DisplayName = theAnswer.DisplayName
                        End If
                        '*** Edit for Custom Door ***
                        If theAnswer.BackendName.Replace(" ", "").ToUpper = "CUSTOM" Then
                            DisplayName = "C"
                        Else
                            ' Quotes and spaces are removed first. A trailing apostrophe removes
                            ' every apostrophe; otherwise any apostrophes left become hyphens.
                            ' Example: 6' 8" becomes 6'8 and then 6-8, while 6' becomes 6.
                            DisplayName = DisplayName.Replace("""", "").Replace(" ", "")

                            If DisplayName.EndsWith("'") Then
                                DisplayName = DisplayName.Replace("'", "")
                            End If
                            If DisplayName.Contains("'") Then
                                DisplayName = DisplayName.Replace("'", "-")
                            End If

                        End If
                        ' There is no Exit For, so a later visible answer with the same normalized
                        ' name replaces an earlier match.
                        If DisplayName = BackEndName Then
                            ReturnValue = theAnswer
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Compares CurrentAnswer with DestAnswer by FloatValue using the upper-cased first letter of
    ''' EvalCode: C is &lt;, D is &lt;=, E is =, F is &gt;= and G is &gt;. Any other letter, or a
    ''' missing answer, gives False.
    ''' </summary>
    Private Function SliderDiscountAnswerEvaluation(ByVal EvalCode As String, ByVal CurrentAnswer As WeltaRia.Answer, ByVal DestAnswer As WeltaRia.Answer) As Boolean
        Dim ReturnValue As Boolean = False
        If CurrentAnswer IsNot Nothing And DestAnswer IsNot Nothing Then
            Dim thisValue As String = CurrentAnswer.BackendName.Replace(" ", "").ToUpper
            ' A custom current answer skips the numeric test and matches only a custom
            ' destination, whatever the operator. A non-custom current answer is always compared
            ' numerically, even against a custom destination.
            If thisValue = "CUSTOM" Then
                If DestAnswer.BackendName.Replace(" ", "").ToUpper = "CUSTOM" Then
                    ReturnValue = True
                End If
            Else
                Dim originalOperator As String = EvalCode.ToUpper.Substring(0, 1)
                If originalOperator = "C" Then
                    If CurrentAnswer.FloatValue < DestAnswer.FloatValue Then
                        ReturnValue = True
                    End If
                ElseIf originalOperator = "D" Then
                    If CurrentAnswer.FloatValue <= DestAnswer.FloatValue Then
                        ReturnValue = True
                    End If
                ElseIf originalOperator = "E" Then
                    If CurrentAnswer.FloatValue = DestAnswer.FloatValue Then
                        ReturnValue = True
                    End If
                ElseIf originalOperator = "F" Then
                    If CurrentAnswer.FloatValue >= DestAnswer.FloatValue Then
                        ReturnValue = True
                    End If
                ElseIf originalOperator = "G" Then
                    If CurrentAnswer.FloatValue > DestAnswer.FloatValue Then
                        ReturnValue = True
                    End If
                End If
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Takes the SeriesID of the last window set whose SeriesID is not 16, then reads its value
    ''' from the attributes table where groupID is 440 and attr1 equals that id. With several rows,
    ''' the last row's first column is returned. No rows or any exception returns "".
    ''' </summary>
    Private Function SliderDiscountGetSeriesShortCode(ByVal oC As WeltaRia.VSACommon) As String
        Dim ReturnValue As String = ""
        Dim seriesID As Integer = -1
        For Each wset As Windowset In oC.WindowSets
            If wset.SeriesID <> 16 Then
                seriesID = wset.SeriesID
            End If
        Next
        ' A SeriesID of zero or below skips the query, including the starting -1 when no window
        ' set qualifies.
        If seriesID > 0 Then
            Dim strSelect As String = "select attrvalue from attributes where groupID = 440 and  attr1 = '" & seriesID.ToString & "'"
            Try
                Dim data As DataTable = Nothing
                ' data starts as Nothing and is checked afterwards; if it is still Nothing, no
                ' rows are read.
                FillAttributeDataset(strSelect, data)

                If data IsNot Nothing Then
                    For Each row As DataRow In data.Rows
                        ReturnValue = row(0).ToString
                    Next
                End If

            Catch ex As Exception
            End Try
        End If

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Turns available discounts named "P|&lt;name&gt;|&lt;flags&gt;" into negative pricing
    ''' modifiers named "&lt;name&gt; Discount". The first flag letter chooses the condition under
    ''' which the discount applies. A trailing "P" makes the amount a fraction of the matched
    ''' modifier; otherwise it is a fixed amount. Names that do not split into exactly three parts
    ''' are skipped.
    ''' </summary>
    Private Sub Apply_PriceMod_Custom_Discounts(ByVal oC As WeltaRia.VSACommon)
        For Each AvailableDiscount As CommonLibrary.NameValue.clsNamefValue In oC.AvailableDiscounts
            ' The "P|" prefix test is case-insensitive, and the flag letters are upper-cased
            ' separately below.
            If AvailableDiscount.Name.ToUpper.StartsWith("P|") = True Then
                Dim tmpDisc As String() = AvailableDiscount.Name.Split(New Char() {"|"c})

                If tmpDisc.Length = 3 Then
                    Dim TempAmount As Single = 0.0
                    Dim DiscountName As String = tmpDisc(1)
                    Dim indexAt As Integer
                    indexAt = 0

                    ' Searches for pricing modifiers matching the upper-cased name, passing the
                    ' previous index as the starting point. The loop repeats only while the search
                    ' returns an index above 0, so a match at index 0 or no match (a negative
                    ' index) ends it.
                    Do
                        indexAt = FindPriceModIndex(oC, DiscountName.ToUpper, indexAt)
                        '*********** Checking Call Width, Call Height, Shipping Price and Job Volume
                        If indexAt >= 0 Then
                            Dim removeDisc As Boolean = False
                            ' P applies when any window has a preferred selection; L, C and S use
                            ' the quote-level low-def, commodity and special-order tests; A always
                            ' applies. Any other letter leaves the discount unapplied.
                            Select Case tmpDisc(2).ToUpper.Substring(0, 1)
                                Case "P"
                                    ' All windows are scanned even after one matches; a single
                                    ' preferred window is enough.
                                    For Each Window As WeltaRia.Window In oC.Windows
                                        If IsPreferedSelection(Window) = True Then
                                            removeDisc = True
                                        End If
                                    Next
                                Case "L"
                                    removeDisc = isLowDef(oC)
                                Case "C"
                                    removeDisc = isCommodity(oC)
                                Case "S"
                                    removeDisc = isSpecialOrder(oC)
                                Case "A"
                                    removeDisc = True
                            End Select
                            If removeDisc = True Then
                                Dim tmpValue As Double = 0.0
                                '****** Price Modtication after discount value ******
                                If tmpDisc(2).ToUpper.EndsWith("P") = True Then
                                    If oC.PricingModifiers.Item(indexAt) IsNot Nothing Then
                                        tmpValue = oC.PricingModifiers.Item(indexAt).ValueD * AvailableDiscount.Value
                                    End If
                                Else
                                    tmpValue = AvailableDiscount.Value
                                End If
                                '**** Round value to custom column from price modification on clsItem2 (2 decimal records) 
                                tmpValue = Convert.ToDouble(Decimal.Zero - Math.Round(CDec(tmpValue), 2))
                                ' TempAmount accumulates over every matching modifier in the Do
                                ' loop, so the discount line carries the running total for this
                                ' available discount.
                                TempAmount = TempAmount + tmpValue
                                Dim discIndex As Integer = FindPriceModIndex(oC, DiscountName & " Discount", 0)

                                ' An existing "<name> Discount" modifier is overwritten only when
                                ' its value is greater than the running total, that is, when the
                                ' new total is the larger, more negative discount. Otherwise a new
                                ' visible modifier holding the total is added.
                                If discIndex >= 0 Then
                                    If oC.PricingModifiers(discIndex).Value > TempAmount Then oC.PricingModifiers(discIndex).Value = CStr(TempAmount)
                                Else
                                    Dim nameValueVisible As New CommonLibrary.NameValue.clsNameValueVisible
                                    nameValueVisible.Name = DiscountName & " Discount"
                                    nameValueVisible.Value = CStr(TempAmount)
                                    oC.PricingModifiers.Add(nameValueVisible)
                                End If
                            End If
                        End If
                    Loop While indexAt > 0
                End If
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Adds the quote's discount lines in a fixed order: project, general, transport, LowE,
    ''' booking, showroom, flyer, other, promotional, booking orders, service, additional and
    ''' pick-up. Most steps measure against totalPrice minus SumConfigurationDiscounts, which
    ''' re-reads oC.Discounts on each call, so lines placed there earlier shrink the base for later
    ''' steps. Any exception silently stops the remaining steps.
    ''' </summary>
    Private Sub ApplyClientDiscounts(ByVal oC As WeltaRia.VSACommon)
        'General Discount line is the line shown on the quote with a % discount. All
        'other discounts are shown as a monetary value instead of a percentage discount.  
        'To figure out monetary value of general discount we must first apply all the 
        'other discounts.  

        'Check if oC.Windows.Count is greater than 0.  If not, exit sub.

        Try

            If oC.Windows.Count = 0 Then Exit Sub

            ' totalPrice is read once and reused as the undiscounted base for every step below.
            Dim totalPrice As Single = GetTotalPrice(oC)
            Dim bookingPrctDisc As Single
            Dim bookingValueM As Single
            Dim lowEPrctDisc As Single
            Dim lowEValueM As Single
            Dim flyerPrctDisc As Single
            Dim flyerValueM As Single
            Dim projectsPrctDisc As Single
            Dim projectsValueM As Single
            Dim projectDiscount As Single = 0
            Dim showroomPrctDisc As Single
            Dim showroomValueM As Single
            Dim otherPrctDisc As Single
            Dim otherValueM As Single
            Dim LevelResult As Single
            ' Project values are read and applied first, so the project line is already added when
            ' the general bucket measures the remaining total.
            projectsPrctDisc = GetWindowDiscountValuePrct(oC, WindowCustomDiscount.projects)
            projectsValueM = GetWindowDiscountValueMonies(oC, WindowCustomDiscount.projects)

            ' The project discount is the only one taken from the full total: percent times total
            ' plus the money value, rounded to 0.01 in the Up direction. Example: 5% of 1000 plus
            ' 10 gives 60. It is added only when positive.
            If projectsValueM <> 0 Or projectsPrctDisc <> 0 Then
                projectDiscount = projectsPrctDisc * totalPrice
                projectDiscount = Me.Round(projectDiscount + projectsValueM, 0.01, RoundingDirections.Up)
                If projectDiscount > 0 Then
                    oC.AddDiscount("Project Discount", projectDiscount, True)
                End If
            End If
            '************* General Discount *******************
            '**************************************
            LevelResult = ApplyDiscountBucket(oC, "General Discount", Me.Round(totalPrice - SumConfigurationDiscounts(oC), 0.01, RoundingDirections.Up), True, RoundingDirections.Up)
            ' The general bucket's result is turned back into a fraction of the total after the
            ' project discount, then stored as a percentage rounded to 0.01 Up and locked on every
            ' window. Example: 90 over 1000 - 60 = 940 gives 0.0957…, stored from 9.57….
            Dim generalPrctDisc As Single = LevelResult / (totalPrice - projectDiscount)
            If generalPrctDisc <> 0 Then
                SetWindowDiscountQuestionFloatValue(oC, qDISCOUNTING_GENERAL_DISCOUNT, Me.Round(generalPrctDisc * 100, 0.01, RoundingDirections.Up), True)
            End If

            ' Every remaining bucket reads its percentage and money value before any of them is
            ' applied.
            bookingPrctDisc = GetWindowDiscountValuePrct(oC, WindowCustomDiscount.Booking)
            bookingValueM = GetWindowDiscountValueMonies(oC, WindowCustomDiscount.Booking)
            lowEPrctDisc = GetWindowDiscountValuePrct(oC, WindowCustomDiscount.LowE)
            lowEValueM = GetWindowDiscountValueMonies(oC, WindowCustomDiscount.LowE)
            flyerPrctDisc = GetWindowDiscountValuePrct(oC, WindowCustomDiscount.Flyer)
            flyerValueM = GetWindowDiscountValueMonies(oC, WindowCustomDiscount.Flyer)
            showroomPrctDisc = GetWindowDiscountValuePrct(oC, WindowCustomDiscount.showroom)
            showroomValueM = GetWindowDiscountValueMonies(oC, WindowCustomDiscount.showroom)
            otherPrctDisc = GetWindowDiscountValuePrct(oC, WindowCustomDiscount.Other)
            otherValueM = GetWindowDiscountValueMonies(oC, WindowCustomDiscount.Other)
            Dim lowEDiscount As Single = 0
            Dim bookingDiscount As Single = 0
            Dim ShowroomDiscount As Single = 0
            Dim flyerDiscount As Single = 0
            Dim otherDiscount As Single = 0

            ' The transport bucket is measured against the total minus the project discount only,
            ' not the running discount sum. It is added without the positive-value check the other
            ' buckets use.
            Dim thedisc As CommonLibrary.NameValue.clsNameValue = CalculateTransportDiscountBucket(oC, totalPrice - projectDiscount)
            oC.AddDiscount(thedisc.Name, Math.Round(Me.Round(CDbl(thedisc.Value), 0.01, RoundingDirections.Up), 2), True)
            'DISCOUNTING BUCKETS END HERE
            If lowEValueM <> 0 Or lowEPrctDisc <> 0 Then
                ' LowE, booking, showroom, flyer and other share one pattern: percent of the
                ' remaining total plus the money value, rounded to 0.01 Up, added only when
                ' positive. If AddDiscount places each line in oC.Discounts, the order changes the
                ' amounts: with 1000 remaining, 10% LowE is 100, and a following 10% booking is
                ' then 10% of 900, which is 90.
                lowEDiscount = lowEPrctDisc * (totalPrice - SumConfigurationDiscounts(oC))
                lowEDiscount = Me.Round(lowEDiscount + lowEValueM, 0.01, RoundingDirections.Up)
                If lowEDiscount > 0 Then
                    oC.AddDiscount("LowE Discount", lowEDiscount, True)
                End If
            End If

            'PRCT AND VALUE IN MONEY BUCKETS END HERE
            If bookingValueM <> 0 Or bookingPrctDisc <> 0 Then
                bookingDiscount = bookingPrctDisc * (totalPrice - SumConfigurationDiscounts(oC))
                bookingDiscount = Me.Round(bookingDiscount + bookingValueM, 0.01, RoundingDirections.Up)
                If bookingDiscount > 0 Then
                    oC.AddDiscount("Booking Discount", bookingDiscount, True)
                End If
            End If

            'SHOWROOM AND OTHER DISCOUNTS END HERE
            If showroomPrctDisc <> 0 Or showroomValueM <> 0 Then
                ShowroomDiscount = showroomPrctDisc * (totalPrice - SumConfigurationDiscounts(oC))
                ShowroomDiscount = Me.Round(ShowroomDiscount + showroomValueM, 0.01, RoundingDirections.Up)
                If ShowroomDiscount > 0 Then
                    oC.AddDiscount("Showroom Discount", ShowroomDiscount, True)
                End If
            End If

            If flyerPrctDisc <> 0 Or flyerValueM <> 0 Then
                flyerDiscount = flyerPrctDisc * (totalPrice - SumConfigurationDiscounts(oC))
                flyerDiscount = Me.Round(flyerDiscount + flyerValueM, 0.01, RoundingDirections.Up)
                If flyerDiscount > 0 Then
                    oC.AddDiscount("Flyer Discount", flyerDiscount, True)
                End If
            End If

            If otherPrctDisc <> 0 Or otherValueM <> 0 Then
                otherDiscount = otherPrctDisc * (totalPrice - SumConfigurationDiscounts(oC))
                otherDiscount = Me.Round(otherDiscount + otherValueM, 0.01, RoundingDirections.Up)
                If otherDiscount > 0 Then

                    'insert Other Discount  
                    oC.AddDiscount(GetWindowOtherDiscountName(oC) & " Discount", otherDiscount, True)

                End If
            End If

            ' The promotional, service and additional buckets get the remaining total unrounded,
            ' use the Down direction, and their return values are not used here.
            ApplyDiscountBucket(oC, "Promotional Discount", totalPrice - SumConfigurationDiscounts(oC), False, RoundingDirections.Down)

            'Apply other discounts values from booking reference 
            If HasBookingTerms(oC) Then ApplyBookingOrders(oC)


            '************* Service Discount *******************
            ApplyDiscountBucket(oC, "Service Discount", totalPrice - SumConfigurationDiscounts(oC), False, RoundingDirections.Down)


            '************* Additional Discount *******************
            ApplyDiscountBucket(oC, "Rona Additional Discount", totalPrice - SumConfigurationDiscounts(oC), False, RoundingDirections.Down)

            ' The pick-up discount gets the remaining total rounded to 0.01 Down, together with
            ' the general percentage computed above.
            ApplyPickUPDiscount(oC, Me.Round(totalPrice - SumConfigurationDiscounts(oC), 0.01, RoundingDirections.Down), generalPrctDisc)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Adds the ValueD of every entry in oc.Discounts; an empty list gives 0.
    ''' </summary>
    Private Function SumConfigurationDiscounts(ByVal oc As WeltaRia.VSACommon) As Single
        Dim totalDiscounts As Single = 0
        For Each discount As CommonLibrary.NameValue.clsNameValueVisible In oc.Discounts
            totalDiscounts = totalDiscounts + discount.ValueD
        Next
        Return totalDiscounts
    End Function
    ''' <summary>
    ''' Maps the discount type to its percentage question and returns the first non-zero value found
    ''' in any window's discounting group, or 0. A type with no mapping also returns 0.
    ''' </summary>
    Private Function GetWindowDiscountValuePrct(ByVal oC As WeltaRia.VSACommon, ByVal DiscountType As WindowCustomDiscount) As Single
        Dim ReturnValue As Single = 0
        Dim questionName As String = ""


        Select Case DiscountType
            Case WindowCustomDiscount.Booking
                questionName = qDISCOUNTING_BOOKING_PRCT
            Case WindowCustomDiscount.Flyer
                questionName = qDISCOUNTING_FLYER_PRCT
            Case WindowCustomDiscount.LowE
                questionName = qDISCOUNTING_LOWE_PRCT
            Case WindowCustomDiscount.Other
                questionName = qDISCOUNTING_OTHER_PRCT
            Case WindowCustomDiscount.projects
                questionName = qDISCOUNTING_PROJECTS_PRCT
            Case WindowCustomDiscount.Promo
                questionName = qDISCOUNTING_PROMOTIONAL_DISCOUNT_PRCT
            Case WindowCustomDiscount.showroom
                questionName = qDISCOUNTING_SHOWROOM_PRCT
        End Select

        If questionName <> "" Then
            If oC IsNot Nothing AndAlso oC.Windows IsNot Nothing Then
                Dim oW As WeltaRia.Window
                For Each oW In oC.Windows
                    If oW.QuestionGroups(qgDISCOUNTING) IsNot Nothing Then
                        If oW.QuestionGroups(qgDISCOUNTING).Questions(questionName) IsNot Nothing Then
                            If oW.QuestionGroups(qgDISCOUNTING).Questions(questionName).CurrentFloatValue <> 0 Then
                                ReturnValue = oW.QuestionGroups(qgDISCOUNTING).Questions(questionName).CurrentFloatValue

                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' Values above 1 are read as whole percentages: 5 becomes 0.05, 0.05 is kept as is, and
        ' exactly 1 stays 1.
        If ReturnValue > 1 Then ReturnValue = ReturnValue / 100

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Returns the current string value of the other-discount name question from the first window
    ''' that has that question, even if the value is empty. An empty result becomes "Other".
    ''' </summary>
    Private Function GetWindowOtherDiscountName(ByVal oc As WeltaRia.VSACommon) As String
        Dim ReturnValue As String = ""
        Dim questionName As String = qDISCOUNTING_OTHER_DISCOUNT_NAME
        If oc IsNot Nothing AndAlso oc.Windows IsNot Nothing Then
            Dim oW As WeltaRia.Window
            For Each oW In oc.Windows
                If oW.QuestionGroups(qgDISCOUNTING) IsNot Nothing Then
                    If oW.QuestionGroups(qgDISCOUNTING).Questions(questionName) IsNot Nothing Then
                        ReturnValue = oW.QuestionGroups(qgDISCOUNTING).Questions(questionName).CurrentStringValue
                        Exit For
                    End If
                End If
            Next
        End If

        If ReturnValue = "" Then
            ReturnValue = "Other"
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Writes aValue to the question in the discounting group of every window that has it, and sets
    ''' Locked to LockQuestion, so a call without the flag unlocks the question.
    ''' </summary>
    Private Sub SetWindowDiscountQuestionFloatValue(ByVal oc As WeltaRia.VSACommon, ByVal aQuestion As String, ByVal aValue As Single, Optional ByVal LockQuestion As Boolean = False)
        If oc IsNot Nothing AndAlso oc.Windows IsNot Nothing Then
            For Each oW As WeltaRia.Window In oc.Windows
                If oW.QuestionGroups(qgDISCOUNTING) IsNot Nothing Then
                    If oW.QuestionGroups(qgDISCOUNTING).Questions(aQuestion) IsNot Nothing Then
                        oW.QuestionGroups(qgDISCOUNTING).Questions(aQuestion).CurrentFloatValue = aValue
                        oW.QuestionGroups(qgDISCOUNTING).Questions(aQuestion).Locked = LockQuestion
                    End If
                End If
            Next
        End If
    End Sub

End Class
