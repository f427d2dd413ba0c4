' Answers configuration questions about a whole multi-window door unit held in a common object:
' whether any window's glass is quick-ship or has standard sizes on file, what the unit weighs,
' and how many days of lead time apply. CalculateWeight walks every window and adds slab, glass,
' frame, sill and post weights into one running total. It then adds brickmould and extended-sill
' weight from the overall bounds that GetOverallWidthHeight returns, rounds the total up and
' writes it to the common's Weight. The lead-time functions work separately: GetLeadTimeCommon
' takes the largest per-window production lead time, GetShipLeadTime reads a client ship-to
' calendar, and FinalizeLeadTime rounds up to whole weeks. Most rates come from attribute and
' pricing-dimension lookups, and a result of 999998 or more is treated as no entry.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Data

Partial Public Class Description
    Inherits GeneratedScript_Description

#Region "Private constants"

#End Region

#Region " IsPreferedSelection "

    ''' <summary>
    ''' Returns True as soon as any window has a door or sidelite glass family whose answer contains
    ''' "QUICK SHIP" in any case, or whose generated glass lookup code matches at least one row in
    ''' attribute group 472. Windows are checked in index order, and the scan stops at the first one
    ''' that qualifies.
    ''' </summary>
    Private Function IsPreferedSelection(ByVal oC As VSACommon) As Boolean
        Dim windowNumber As Integer
        Dim checkGlassSizes As Boolean = False
        Dim np As Integer = 0
        ' The flag is never reset inside the loop, so once one window sets it, it stays True.
        For windowNumber = np To oC.Windows.Count - 1

            ' Cleared for each window so that only this window's code can reach the attribute
            ' query below.
            Dim glassLookupCode As String = ""

            ' The group and question are checked for Nothing before their answer is read, and the
            ' answers "Unanswered" and "No Glass" mean there is no glass to check.
            If oC.Windows(windowNumber).QuestionGroups("Door Panel") IsNot Nothing _
                AndAlso oC.Windows(windowNumber).QuestionGroups("Door Panel").Questions("Door Glass Family") IsNot Nothing _
                AndAlso ((oC.Windows(windowNumber).QuestionGroups("Door Panel").Questions("Door Glass Family").CurrentAnswerBackendName <> "Unanswered") _
                And (oC.Windows(windowNumber).QuestionGroups("Door Panel").Questions("Door Glass Family").CurrentAnswerBackendName <> "No Glass")) Then

                ' A quick-ship family qualifies on its own, with no size lookup; only other
                ' families build a lookup code.
                If oC.Windows(windowNumber).QuestionGroups("Door Panel").Questions("Door Glass Family").CurrentAnswerBackendName.ToUpper.Contains("QUICK SHIP") Then
                    checkGlassSizes = True
                Else
                    glassLookupCode = GenerateGlassLookupCode(oC.Windows(windowNumber), True)
                End If
            End If

            ' The sidelite runs after the door, so when both branches build a code, the sidelite's
            ' code replaces the door's and only one query runs for this window.
            If oC.Windows(windowNumber).QuestionGroups("Sidelite Panel") IsNot Nothing _
                AndAlso oC.Windows(windowNumber).QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Family") IsNot Nothing _
                AndAlso ((oC.Windows(windowNumber).QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Family").CurrentAnswerBackendName <> "Unanswered") _
                And (oC.Windows(windowNumber).QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Family").CurrentAnswerBackendName <> "No Glass")) Then

                If oC.Windows(windowNumber).QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Family").CurrentAnswerBackendName.ToUpper.Contains("QUICK SHIP") Then
                    checkGlassSizes = True
                Else
                    glassLookupCode = GenerateGlassLookupCode(oC.Windows(windowNumber), True)
                End If
            End If

            ' An empty code means this window had no glass needing a lookup, or only quick-ship
            ' glass, so the database is not queried.
            If glassLookupCode <> "" Then
                ' Single quotes in the code are doubled so that the code stays inside the SQL
                ' string literal.
                Dim strSQL As String = "Select Attr2,attr3,attrvalue,flddesc from attributes WHERE GroupID = 472 and Attr1 = '" + glassLookupCode.Replace("'", "''") + "'"
                Try
                    Dim oDA As New PKDataAccess(Me)
                    Dim tblAvailableStandardSizes As DataTable = Nothing
                    Dim dsTemp As DataSet = oDA.ExecuteQuery(strSQL)
                    ' Guards against a query that returns no DataSet or no tables, which leaves
                    ' the flag as it was.
                    If Not dsTemp Is Nothing AndAlso dsTemp.Tables.Count > 0 Then
                        tblAvailableStandardSizes = dsTemp.Tables(0)
                    End If
                    If Not (tblAvailableStandardSizes Is Nothing) Then
                        ' Any single row is enough to set the flag; zero rows leave it unchanged.
                        For Each sr As DataRow In tblAvailableStandardSizes.Rows
                            checkGlassSizes = True
                        Next
                    End If
                Catch ex As Exception
                End Try
            End If

            ' Setting the index to Count makes the Next step carry it past the last index, so the
            ' loop ends after this window.
            If checkGlassSizes Then
                windowNumber = oC.Windows.Count
            End If

        Next windowNumber
        ' False when no window qualifies, and also when the collection has no windows.
        Return checkGlassSizes
    End Function

#End Region

#Region " CalculateWeight "

    ''' <summary>
    ''' Sums one weight for the whole common across all windows, then adds unit-level brickmould and
    ''' extended-sill weight, rounds up and stores it in oCommon.Weight. Sizes are divided by 144
    ''' for areas and by 12 for lengths, so the per-square-foot and per-lineal-foot rates from the
    ''' lookups apply to inch measurements.
    ''' </summary>
    Private Sub CalculateWeight(ByVal oCommon As VSACommon)

        ' Passed as the second key of the slab weight lookup.
        Const NET_WEIGHT As String = "0"

        Dim transomWidth As Single

        Dim CT As PricingReturnCodes
        Dim frameWidth As Single
        Dim brickMouldWidth As Single
        ' Holds the total for every window together; it is never reset per window.
        Dim unitWeight As Single = 0.0!
        Dim sillWeight As Single
        Dim frameBasePrice As Single
        Dim sillBasePrice As Single
        Dim currentWindow As Window
        Dim panels As Integer
        Dim panelWidth As Single
        Dim panelHeight As Single
        Dim nextWidth As Single
        Dim nextHeight As Single
        Dim unitTransomWidthDim As Single
        Dim framePricingDimString As String
        Dim sillPricingDimString As String
        Dim transomHeightDim As Single
        Dim tempQuestionValue As String
        Dim jambWidth As Single
        Dim tempBrickMould As String
        Dim doorGlassWeight As Single
        Dim strSL As String

        'NOTE: needs to be fixed based on finished values (not Dimensions or sizes)
        Dim oCurrentQuestion As Question
        Dim oCurrentQuestionGroup As QuestionGroup

        'NOTE: NOT CALCULATED IN FEET
        'NOTE: Add Frame weight
        'NOTE: Add sill weight

        For Each currentWindow In oCommon.Windows
            ' A size of -1 means no glass size was found, and the glass and insert steps then run
            ' only when both sizes end up positive.
            panelHeight = -1
            panelWidth = -1
            ' Stays 1 here, so the cut-out and glass weight are each counted once per window
            ' before any panel multiplier.
            panels = 1

            ' Product type 1 takes its glass size from the first glass item and gets no slab
            ' weight; every other type goes through the slab lookup.
            If currentWindow.ProductType = 1 Then
                'NOTE: use glass 1 for everything.
                If currentWindow.glass.Count > 0 Then
                    panelWidth = currentWindow.glass(0).Width
                    panelHeight = currentWindow.glass(0).Height
                End If
            Else
                'NOTE : BC Pricing is based on the next increment up in size
                nextWidth = GetNextLargerAnswer(currentWindow.Width, currentWindow.Dimensions("Call Width"))
                nextHeight = GetNextLargerAnswer(currentWindow.Height, currentWindow.Dimensions("Call Height"))

                ' The result held in unitTransomWidthDim is the slab weight for the snapped width
                ' and height, and it is adjusted below for glass inserts.
                unitTransomWidthDim = DataAccess.LookupPricingDim("Weight Entry Door Slab-Sidelite ", NET_WEIGHT, nextWidth, nextHeight, CT, 1)
                ' Checked before the cut-out and panel adjustments, because those change the value
                ' and would hide the 999998 no-entry marker.
                Dim slabFound As Boolean = unitTransomWidthDim < 999998.0F

                strSL = String.Empty
                oCurrentQuestion = Nothing
                ' The sidelite glass size question wins when it is visible; the door panel size is
                ' read only when it is not.
                oCurrentQuestionGroup = currentWindow.QuestionGroups("Sidelite Panel")
                If oCurrentQuestionGroup IsNot Nothing Then
                    oCurrentQuestion = oCurrentQuestionGroup.Questions(qSIDELITEGLASSSIZE)
                End If
                If oCurrentQuestion IsNot Nothing AndAlso (oCurrentQuestion.Visible = True) Then
                    strSL = oCurrentQuestion.CurrentAnswerBackendName
                Else
                    oCurrentQuestionGroup = currentWindow.QuestionGroups("Door Panel")
                    If oCurrentQuestionGroup IsNot Nothing Then
                        oCurrentQuestion = oCurrentQuestionGroup.Questions(qDOORPANELGLASSSIZE)
                    End If
                    If oCurrentQuestion IsNot Nothing AndAlso (oCurrentQuestion.Visible = True) Then
                        strSL = oCurrentQuestion.CurrentAnswerBackendName
                    End If
                End If
                ' Expects a size in the form "width x height" with a lower-case x. For example,
                ' "22 1/2 x 64" splits into "22 1/2" and "64", which convert to 22.5 and 64.
                If Len(strSL) > 0 AndAlso strSL.Contains("x") Then
                    Dim aryStrSL() As String = Split(strSL, "x")
                    Dim i As Integer
                    Dim j As Single

                    For i = 0 To 1
                        j = 0
                        aryStrSL(i) = Trim(aryStrSL(i))
                    Next i
                    panelWidth = ConvertToNumber(aryStrSL(0))
                    panelHeight = ConvertToNumber(aryStrSL(1))
                End If

                ' For a 22 by 64 insert with cut-out rate c, the slab loses (23 × 65 / 144) × c,
                ' or about 10.38c. It then gains the moulding rate times (44 + 128) / 12, or about
                ' 14.33 lineal feet.
                If panelWidth > 0 And panelHeight > 0 Then
                    'NOTE : Removing Cut of Inserts
                    Dim convCutInserts As Single = CType(DataAccess.LookupAttribute("Slab Cut-out adjustment for glass inserts", "-", "-", "173"), Single)
                    ' One inch is added to each side before the area is taken, so the cut-out is
                    ' computed for a slightly larger opening than the glass.
                    unitTransomWidthDim = unitTransomWidthDim - ((panelWidth + 1) * (panelHeight + 1) / 144 * convCutInserts) * panels

                    'NOTE : Adding PVC Moulding
                    Dim convPVC As Single = CType(DataAccess.LookupAttribute("Glass Moudling PVC Ext. & Int.", "-", "-", "173"), Single)

                    convPVC = CType(DataAccess.LookupAttribute("Glass Moulding ALUM Ext. / PVC Int.", "-", "-", "173"), Single)
                    unitTransomWidthDim = unitTransomWidthDim + convPVC * ((2 * panelWidth) + (2 * panelHeight)) / 12
                End If

                ' Slab, cut-out and moulding are all scaled together by the panel count; for
                ' example, product type 32 gives three panels and triples the adjusted slab
                ' weight.
                unitTransomWidthDim = unitTransomWidthDim * GetPanelCount(currentWindow)

                ' A lookup of 999998 or more is no entry, so it adds nothing. The same rule
                ' applies to every lookup below.
                If slabFound Then
                    unitWeight += unitTransomWidthDim
                End If

            End If


            '-----------------------------------------------------
            'NOTE : Glass Weight
            '-----------------------------------------------------
            If panelWidth > 0 And panelHeight > 0 Then
                ' Also runs for product type 1, using the first glass item's size found above.
                doorGlassWeight = 0
                Dim strDDGL As String = String.Empty
                oCurrentQuestion = Nothing
                ' The glass family is read from the sidelite first and from the door only when the
                ' sidelite question is absent or hidden, matching the order used for the size.
                oCurrentQuestionGroup = currentWindow.QuestionGroups("Sidelite Panel")
                If oCurrentQuestionGroup IsNot Nothing Then
                    oCurrentQuestion = oCurrentQuestionGroup.Questions("Sidelite Glass Family")
                End If
                If oCurrentQuestion IsNot Nothing AndAlso (oCurrentQuestion.Visible = True) Then
                    strDDGL = oCurrentQuestion.CurrentAnswerBackendName
                Else
                    oCurrentQuestionGroup = currentWindow.QuestionGroups("Door Panel")
                    If oCurrentQuestionGroup IsNot Nothing Then
                        oCurrentQuestion = oCurrentQuestionGroup.Questions("Door Glass Family")
                    End If
                    If oCurrentQuestion IsNot Nothing AndAlso (oCurrentQuestion.Visible = True) Then
                        strDDGL = oCurrentQuestion.CurrentAnswerBackendName
                    End If
                End If
                ' Only the exact answer "Standard" uses the double-glazed rate; any other
                ' non-empty family without "No Glass" uses the triple or decorative rate. A 22 by
                ' 64 panel is about 9.78 square feet times that rate.
                If Len(strDDGL) > 0 AndAlso Not strDDGL.Contains("No Glass") Then
                    If strDDGL = "Standard" Then
                        doorGlassWeight = CType(DataAccess.LookupAttribute("Double Glazed Sealed Units", "-", "-", "173"), Single)
                    Else
                        doorGlassWeight = CType(DataAccess.LookupAttribute("Triple or Decorative Sealed Units", "-", "-", "173"), Single)
                    End If

                    doorGlassWeight = ((panelWidth * panelHeight) / 144) * doorGlassWeight * panels

                End If

                ' doorGlassWeight stays 0 when no family was found, so nothing is added in that
                ' case either.
                If doorGlassWeight < 999998.0F Then
                    unitWeight += doorGlassWeight
                End If
            End If

            '-----------------------------------------------------
            'NOTE : Frame Dimension & Weight
            '-----------------------------------------------------

            jambWidth = 1


            ' The jamb width starts at 1. A visible custom overall width wins, then the two listed
            ' jamb extension answers (8.25 or 9.25), then the jamb depth question. A visible
            ' extension answer not in the list leaves 1.
            oCurrentQuestionGroup = currentWindow.QuestionGroups(qgFRAME)
            ' These names stay in use when the window has no frame group, so the lookups below
            ' still run with the defaults.
            framePricingDimString = "Weight Transom PVC Frame"
            sillPricingDimString = "Weight Transom PVC Frame"
            If oCurrentQuestionGroup IsNot Nothing Then
                oCurrentQuestion = oCurrentQuestionGroup.Questions("Custom Jamb Overall Width")
                If oCurrentQuestion IsNot Nothing AndAlso (oCurrentQuestion.Visible = True) Then
                    jambWidth = oCurrentQuestion.CurrentFloatValue
                Else
                    oCurrentQuestion = oCurrentQuestionGroup.Questions("Other Jamb Extension Width")
                    If oCurrentQuestion IsNot Nothing AndAlso (oCurrentQuestion.Visible = True) Then
                        tempQuestionValue = oCurrentQuestion.CurrentAnswerBackendName
                        Select Case tempQuestionValue
                            Case "8 1/4"" (Extended to Interior)", "8 1/4"" (Extended to Exterior)"
                                jambWidth = 8.25
                            Case "9 1/4"" (Extended to Interior)", "9 1/4"" (Extended to Exterior)"
                                jambWidth = 9.25
                        End Select
                    Else
                        oCurrentQuestion = oCurrentQuestionGroup.Questions(qFRAMEJambDepth)
                        If oCurrentQuestion IsNot Nothing AndAlso (oCurrentQuestion.Visible = True) Then
                            jambWidth = oCurrentQuestion.CurrentFloatValue
                        End If
                    End If
                End If

                ' Product type 1 uses the transom frame rate, switching to the wood rate when the
                ' material answer is "Wood", and uses that same rate for its sill. Other types use
                ' separate jamb-and-head and sill per-lineal-foot rates.
                If currentWindow.ProductType = 1 Then
                    framePricingDimString = "Weight Transom PVC Frame"
                    oCurrentQuestion = oCurrentQuestionGroup.Questions("Transom Frame Material")
                    If oCurrentQuestion IsNot Nothing AndAlso (oCurrentQuestion.Visible = True) Then
                        If oCurrentQuestion.CurrentAnswerBackendName = "Wood" Then
                            framePricingDimString = "Weight Transom Wood Frame"
                        End If
                    End If

                    sillPricingDimString = framePricingDimString
                Else
                    framePricingDimString = "Weight Jamb and Head Per Lineal Foot"
                    sillPricingDimString = "Weight Sill per Lineal Foot"
                End If
            End If


            ' The jamb width is the width key, with height 0, so the rate depends only on frame
            ' depth.
            frameBasePrice = DataAccess.LookupPricingDim(framePricingDimString, "0", jambWidth, 0, CT, 1)

            If frameBasePrice < 999998.0F Then
                'NOTE perimeter - so it's jambX2 + head + jamb
                unitWeight += frameBasePrice * (currentWindow.Width + (currentWindow.Height * 2)) / 12
            End If

            sillBasePrice = DataAccess.LookupPricingDim(sillPricingDimString, "0", jambWidth, 0, CT, 1)

            If sillBasePrice < 999998.0F Then
                ' For a 36-inch-wide window this adds 3 feet times the sill rate.
                unitWeight += sillBasePrice * currentWindow.Width / 12  '  NOTE: width only
            End If

            'NOTE -- Attribute is obsolete! Removed extra F and J from grid attribute
            'NOTE -- Attribute is obsolete! (costgridlookup.cs)

            frameBasePrice = CType(DataAccess.LookupAttribute("POST/Astragal weight per linear ft", "-", "-", "173"), Single)

            ' Product types 31 and 36 add one post of full height, 32 and 37 add two, and 33 and
            ' 38 add three; any other type adds none. With two posts on an 80-inch window, the
            ' weight is 2 × rate × 80 / 12, or about 13.33 × rate.
            If frameBasePrice < 999998.0F Then
                Select Case currentWindow.ProductType
                    Case 31, 36
                        unitWeight += frameBasePrice * currentWindow.Height / 12
                    Case 32, 37
                        unitWeight += 2 * frameBasePrice * currentWindow.Height / 12
                    Case 33, 38
                        unitWeight += 3 * frameBasePrice * currentWindow.Height / 12
                End Select
            End If

        Next currentWindow


        ' The ByRef outputs are filled in order: frameWidth gets the smallest start X, sillWeight
        ' the smallest start Y, brickMouldWidth the largest end X and transomHeightDim the largest
        ' end Y. The differences below are therefore the overall width and height of the unit.
        GetOverallWidthHeight(oCommon, frameWidth, sillWeight, brickMouldWidth, transomHeightDim)
        'NOTE : Brickmoulding (Jamb & Head)
        If doesWindowHasBrickMould(oCommon) Then
            transomWidth = CType(DataAccess.LookupAttribute("Brickmould (Jamb & Head)", "-", "-", "173"), Single)

            If transomWidth < 999998.0F Then
                ' Covers the overall width plus both sides; for bounds from 0 to 72 across and 0
                ' to 82 up, (72 + 164) / 12 is about 19.67 feet times the brickmould rate.
                unitWeight += transomWidth * (brickMouldWidth - frameWidth + (2 * (transomHeightDim - sillWeight))) / 12.0F
            End If



            ' Every window is visited and the last one that has the question supplies the answer.
            tempBrickMould = ""
            For Each currentWindow In oCommon.Windows
                If Not currentWindow.QuestionGroups(qgFRAME) Is Nothing Then
                    If Not currentWindow.QuestionGroups(qgFRAME).Questions("Brickmould or Nail Fin") Is Nothing Then
                        tempBrickMould = currentWindow.QuestionGroups(qgFRAME).Questions("Brickmould or Nail Fin").CurrentAnswerBackendName
                    End If
                End If
            Next currentWindow
            ' The rate is reset to 0, so an answer that mentions neither "1 1/4" nor both "2" and
            ' "Ext Sill" adds no extended sill. "1 1/4" is tested first.
            If tempBrickMould <> "" Then
                transomWidth = 0
                If tempBrickMould.Contains("1 1/4") Then
                    transomWidth = CType(DataAccess.LookupAttribute("Extended Sill 1 1/4""", "-", "-", "173"), Single)
                ElseIf tempBrickMould.Contains("2") And tempBrickMould.Contains("Ext Sill") Then
                    transomWidth = CType(DataAccess.LookupAttribute("Extended Sill 2""", "-", "-", "173"), Single)
                End If

            End If

            ' The extended sill runs across the overall width only.
            If transomWidth > 0.0F And transomWidth < 999998.0F Then
                unitWeight += transomWidth * (brickMouldWidth - frameWidth) / 12.0F
            End If
        End If

        'NOTE:  simple rounding routine.
        If unitWeight > CLng(unitWeight) Then
            unitWeight = CLng(unitWeight) + 1
        Else
            unitWeight = CLng(unitWeight)
        End If
        oCommon.Weight = unitWeight

    End Sub

    ''' <summary>Converts a string to a number  This conversion ignores everything but numbers.</summary>
    ''' <param name="strString">The String that represents some value as text.</param>
    ''' <returns>The string value converted to a single  including fractions.</returns>
    Private Function ConvertToNumber(ByVal strString As String) As Single
        ' Returns 0 unless one of the conversions below produces a value.
        ConvertToNumber = 0.0F
        ' A plain numeric string such as "64" is converted directly and skips the character
        ' filter.
        If IsNumeric(strString) Then
            Return CType(strString, Single)
        End If

        Dim sqrn As String = ""
        Dim ch As Char
        Dim ich As String
        ' Keeps only characters that IsNumeric accepts on their own, plus slashes and spaces. For
        ' example, "22 1/2in" becomes "22 1/2" before being trimmed and passed to
        ' GeneralMath.ConvertFractionToDecimal.
        For Each ch In strString
            ich = ""
            If IsNumeric(ch.ToString) Or (ch.ToString = "/") Or (ch.ToString = " ") Then
                sqrn = sqrn & ch.ToString
            End If
        Next

        strString = Trim(sqrn)
        ConvertToNumber = GeneralMath.ConvertFractionToDecimal(strString)
    End Function

    ''' <summary>Determines number of panels based on product type</summary>
    ''' <param name="oW">The window.</param>
    ''' <returns>number of panels.</returns>
    Private Function GetPanelCount(ByVal oW As Window) As Integer
        ' Any product type not listed below counts as one panel; for example, type 60 gives 2 and
        ' type 62 gives 4.
        Dim panels As Integer = 1
        Select Case oW.ProductType
            Case 28, 31, 36, 60
                panels = 2
            Case 32, 37, 61
                panels = 3
            Case 33, 38, 62
                panels = 4
        End Select
        Return panels
    End Function

    ''' <summary>Retrieves next larger Answer value based on single size value for pricing lookup only.</summary>
    ''' <param name="oDim">Dimension.</param>
    ''' <param name="sValue">BC's interpretation of the size within the window.</param>
    Private Function GetNextLargerAnswer(ByVal sValue As Single, ByVal oDim As Dimension) As Single
        ' Returns the numeric display name of the dimension's chosen answer. It returns 0 when the
        ' dimension is Nothing, when no answer is found, or when the display name is not numeric
        ' after inch marks are removed.
        Dim NextLarger As Single = 0
        Dim currentAnswer As Answer
        Dim displayName As String

        currentAnswer = Nothing

        If oDim IsNot Nothing Then
            ' An answer already chosen on the dimension is used as it is, without comparing it to
            ' the size.
            If Not oDim.CurrentAnswer Is Nothing Then
                currentAnswer = oDim.CurrentAnswer
            Else
                ' Every visible answer with a value at or below the size overwrites the previous
                ' one, so the last such answer in list order wins.
                For Each oA As Answer In oDim.Answers
                    If oA.Visible Then
                        If oA.FloatValue <= sValue Then
                            currentAnswer = oA
                        End If
                    End If
                Next oA
            End If

            If Not currentAnswer Is Nothing Then
                displayName = currentAnswer.DisplayName
                ' Chr(34) is the double quote, so a display name such as 36" becomes 36 before the
                ' numeric test.
                If displayName.Contains(Chr(34)) Then
                    displayName = Replace(displayName, Chr(34), "")
                End If

                If IsNumeric(displayName) Then
                    NextLarger = CType(displayName, Single)
                End If
            End If
        End If

        Return NextLarger

    End Function

    ''' <summary>Gets the overall width height.  Note this routine ignores the other header issues.</summary>
    ''' <param name="SourceCommon">The source common.</param>
    ''' <param name="sStartX">The s start X.</param>
    ''' <param name="sStartY">The s start Y.</param>
    ''' <param name="sEndX">The s end X.</param>
    ''' <param name="sEndY">The s end Y.</param>
    Private Sub GetOverallWidthHeight(ByVal SourceCommon As VSACommon, ByRef sStartX As Single, ByRef sStartY As Single, ByRef sEndX As Single, ByRef sEndY As Single)

        ' Seeds both bounds from the first window, so the common needs at least one window. The
        ' loop then widens them to the smallest starts and largest ends; for windows at X 0 with
        ' width 36 and X 36 with width 12, the X bounds become 0 and 48.
        sStartX = SourceCommon.Windows(0).StartX
        sStartY = SourceCommon.Windows(0).StartY
        sEndX = SourceCommon.Windows(0).StartX + SourceCommon.Windows(0).Width
        sEndY = SourceCommon.Windows(0).StartY + SourceCommon.Windows(0).Height

        For Each tempWindow As Window In SourceCommon.Windows

            If sStartX > tempWindow.StartX Then
                sStartX = tempWindow.StartX
            End If

            If sStartY > tempWindow.StartY Then
                sStartY = tempWindow.StartY
            End If

            If sEndX < tempWindow.StartX + tempWindow.Width Then
                sEndX = tempWindow.StartX + tempWindow.Width
            End If

            If sEndY < tempWindow.StartY + tempWindow.Height Then
                sEndY = tempWindow.StartY + tempWindow.Height
            End If
        Next
    End Sub

    ''' <summary>Computes the specified Ships leadtime.  
    ''' This is called by the application to get the leadtime for the shipping calendar.
    ''' It does not factor in holidays and shutdowns (unless specifically declared.)
    ''' It will iterate up to 2 times to find the date.  This would be to find the maximum number of potentially available days.
    ''' </summary>
    ''' <param name="SourceCommon">The source common.</param>
    ''' <param name="LeadTimeForProduction">The lead time for production.  This is the number of days that it will
    ''' take for the widget to be made.
    ''' </param>
    Private Function GetShipLeadTime(ByVal SourceCommon As MIREVELCommon, ByVal LeadTimeForProduction As Integer) As Integer

        Dim ProductionLeadTime As Integer = 0

        Dim SqlCommandString As String = "SELECT ID, Name, ClientID, ShipLeadTime, ShipMonday, ShipTuesday, ShipWenesday, ShipThursday, ShipFriday, ShipSaturday, ShipSunday, ShipMondayLoadDay, " & _
                                         " ShipTuesdayLoadDay, ShipWenesdayLoadDay, ShipThursdayLoadDay, ShipFridayLoadDay, ShipSaturdayLoadDay, ShipSundayLoadDay" & _
                                         " FROM ClientsShipAddresses where ClientID = @ClientID and Name = @Name"

        Dim DBConnectionString As String = ""
        ' The connection string is set only when the config object is exactly this config type;
        ' otherwise it stays empty and no query runs.
        If Not Me.LibraryObject.ParadigmPlusAppConfig Is Nothing AndAlso Me.LibraryObject.ParadigmPlusAppConfig.GetType Is GetType(ParadigmPlusAppConfig) Then
            DBConnectionString = CType(Me.LibraryObject.ParadigmPlusAppConfig, ParadigmPlusAppConfig).CenterpointConnectionString
        End If

        Dim DBReturn As SqlClient.SqlDataReader
        Dim DBCon As SqlClient.SqlConnection
        Dim CellDatum As String

        Dim bMonday As Boolean = False
        Dim bTuesday As Boolean = False
        Dim bWensday As Boolean = False
        Dim bThursday As Boolean = False
        Dim bFriday As Boolean = False
        Dim bSaturday As Boolean = False
        Dim bSunday As Boolean = False

        Dim iMondayLoadDay As Integer = 0
        Dim iWensdayLoadDay As Integer = 0
        Dim iThursdayLoadDay As Integer = 0
        Dim iFridayLoadDay As Integer = 0
        Dim iSaturdayLoadDay As Integer = 0
        Dim iSundayLoadDay As Integer = 0
        Dim iTuesdayLoadDay As Integer = 0

        Dim bUseSpecifiedShippingCalendar As Boolean = False

        Dim ShipDayLoadDayList As New Collection

        ''Exit from the function when the ship-to address is empty. Case# 69101
        If SourceCommon.clientInfo.ShippingInfo.Name.Replace("'", "''") = "" Then
            Return ProductionLeadTime
        End If
        ''.End Case# 69101

        If Not DBConnectionString = "" Then

            DBReturn = Nothing
            DBCon = Nothing

            Try

                ' The client ID and name are bound as parameters rather than placed in the SQL
                ' text.
                DBCon = New SqlClient.SqlConnection(DBConnectionString)
                DBCon.Open()

                Dim cmd As New SqlClient.SqlCommand(SqlCommandString, DBCon)
                cmd.Parameters.AddWithValue("@ClientID", SourceCommon.clientInfo.ClientID.ToString)
                cmd.Parameters.AddWithValue("@Name", SourceCommon.clientInfo.ShippingInfo.Name)
                DBReturn = cmd.ExecuteReader
                If DBReturn IsNot Nothing Then
                    If DBReturn.HasRows Then
                        While (DBReturn.Read)

                            ' Any returned row turns on the calendar, and several rows all add
                            ' their flagged days to the same list in row order.
                            bUseSpecifiedShippingCalendar = True

                            'Seperate 1 - 7.
                            'Iteration Increment of 5
                            'NOTE : bMonday = 1 mean that Production does both Loading and Shipping on a Monday.
                            CellDatum = DBReturn.GetValue(4).ToString
                            ' Columns 4 to 10 are the Monday-to-Sunday ship flags and columns 11
                            ' to 17 the matching load days. Only a flag that Val reads as exactly
                            ' 1 counts, and each one adds a pair of ship day number (1 to 7) and
                            ' load day.
                            If Val(CellDatum) = 1 Then
                                bMonday = True
                                iMondayLoadDay = Val(DBReturn.GetValue(11).ToString)
                                ShipDayLoadDayList.Add(New KeyValuePair(Of Integer, Integer)(1, Val(DBReturn.GetValue(11).ToString)))
                            End If

                            'NOTE : bTuesday = 1 mean that Production does both Loading and Shipping on a Tuesday.
                            CellDatum = DBReturn.GetValue(5).ToString
                            If Val(CellDatum) = 1 Then
                                bTuesday = True
                                iTuesdayLoadDay = Val(DBReturn.GetValue(12).ToString)
                                ShipDayLoadDayList.Add(New KeyValuePair(Of Integer, Integer)(2, Val(DBReturn.GetValue(12).ToString)))
                            End If

                            'NOTE : bWensday = 1 mean that Production does both Loading and Shipping on a Wensday.
                            CellDatum = DBReturn.GetValue(6).ToString
                            If Val(CellDatum) = 1 Then
                                bWensday = True
                                iWensdayLoadDay = Val(DBReturn.GetValue(13).ToString)
                                ShipDayLoadDayList.Add(New KeyValuePair(Of Integer, Integer)(3, Val(DBReturn.GetValue(13).ToString)))
                            End If

                            'NOTE : bThursday = 1 mean that Production does both Loading and Shipping on a Thursday.
                            CellDatum = DBReturn.GetValue(7).ToString
                            If Val(CellDatum) = 1 Then
                                bThursday = True
                                iThursdayLoadDay = Val(DBReturn.GetValue(14).ToString)
                                ShipDayLoadDayList.Add(New KeyValuePair(Of Integer, Integer)(4, Val(DBReturn.GetValue(14).ToString)))
                            End If

                            'NOTE : bFriday = 1 mean that Production does both Loading and Shipping on a Friday.
                            CellDatum = DBReturn.GetValue(8).ToString
                            If Val(CellDatum) = 1 Then
                                bFriday = True
                                iFridayLoadDay = Val(DBReturn.GetValue(15).ToString)
                                ShipDayLoadDayList.Add(New KeyValuePair(Of Integer, Integer)(5, Val(DBReturn.GetValue(15).ToString)))
                            End If

                            'NOTE : bSaturday = 1 mean that Production does both Loading and Shipping on a Saturday.
                            CellDatum = DBReturn.GetValue(9).ToString
                            If Val(CellDatum) = 1 Then
                                bSaturday = True
                                iSaturdayLoadDay = Val(DBReturn.GetValue(16).ToString)
                                ShipDayLoadDayList.Add(New KeyValuePair(Of Integer, Integer)(6, Val(DBReturn.GetValue(16).ToString)))
                            End If

                            'NOTE : bSunday = 1 mean that Production does both Loading and Shipping on a Sunday.
                            CellDatum = DBReturn.GetValue(10).ToString
                            If Val(CellDatum) = 1 Then
                                bSunday = True
                                iSundayLoadDay = Val(DBReturn.GetValue(17).ToString)
                                ShipDayLoadDayList.Add(New KeyValuePair(Of Integer, Integer)(7, Val(DBReturn.GetValue(17).ToString)))
                            End If
                        End While
                    End If
                End If

            Catch ex As Exception


            Finally
                ' Runs after success and after failure alike, so an opened connection is always
                ' closed and disposed.
                If DBCon IsNot Nothing AndAlso DBCon.State = ConnectionState.Open Then
                    DBCon.Close()
                    DBCon.Dispose()
                    DBCon = Nothing
                End If
            End Try
        End If

        'from LeadTimeForProduction we want to Seperate 1 - 7.
        'Iteration Increment of 5
        'The calendar will now have a list of valid Days / LoadDays
        'If the BOM day list <= 7 then simply use this list for shipping date.
        'Otherise its assume there are more than 7 items on the BOM
        'and their is a more complex ship date calculation.

        If bUseSpecifiedShippingCalendar = True Then


            ' Only the remainder within a five-day cycle is used; a lead time of 12 gives 2.
            Dim DayNumberToCalculate = LeadTimeForProduction Mod 5
            'BOM has less than 7 items.
            If ShipDayLoadDayList.Count > 0 Then
                Dim ShippableDay As KeyValuePair(Of Integer, Integer)
                Dim iteration As Integer = 0

                ' With one ship day, a day number below the remainder is pushed into the next
                ' five-day cycle. For example, ship day 1 with remainder 3 gives iteration 1.
                If ShipDayLoadDayList.Count = 1 Then
                    ShippableDay = CType(ShipDayLoadDayList.Item(1), KeyValuePair(Of Integer, Integer))
                    If ShippableDay.Key < DayNumberToCalculate Then
                        iteration = 1
                    End If

                ElseIf ShipDayLoadDayList.Count >= 1 Then
                    ' Walks the days in list order, looking for the first whose number plus five
                    ' per completed pass reaches the remainder. Each full pass adds one to the
                    ' iteration, and the search gives up once the iteration passes 1.
                    Dim Found As Boolean = False
                    Dim counter As Integer = 0
                    While Found = False
                        If Not ShipDayLoadDayList.Item(counter + 1) Is Nothing Then
                            If CType(ShipDayLoadDayList.Item(counter + 1), KeyValuePair(Of Integer, Integer)).Key + (iteration * 5) >= DayNumberToCalculate Then
                                Found = True
                                ShippableDay = CType(ShipDayLoadDayList.Item(counter + 1), KeyValuePair(Of Integer, Integer))
                            End If
                        End If
                        counter = counter + 1

                        If counter = ShipDayLoadDayList.Count Then
                            counter = 0
                            iteration = iteration + 1
                        End If

                        If iteration > 1 Then
                            Found = True
                        End If
                    End While
                End If

                ' A key of 0 is the default pair, meaning no day was chosen, and the lead time
                ' then stays 0.
                If Not ShippableDay.Key = 0 Then

                    If Not ShippableDay.Key = ShippableDay.Value Then

                        If ShippableDay.Key > ShippableDay.Value Then
                            ' The load day falls before the ship day, so five days are added to
                            ' wrap around; ship day 4 with load day 2, remainder 1 and iteration 0
                            ' gives 2 + 5 - 4 - 1 = 2.
                            ProductionLeadTime = ShippableDay.Value + 5 - ShippableDay.Key + (iteration * 5) - DayNumberToCalculate
                        Else
                            ' For ship day 2 with load day 4, remainder 1 and iteration 0, this
                            ' gives 4 - 1 = 3.
                            ProductionLeadTime = ShippableDay.Value + (iteration * 5) - DayNumberToCalculate
                        End If
                    Else
                        ' When the ship and load days match, the ship day alone is used; ship day
                        ' 3 with remainder 2 and iteration 0 gives 1.
                        ProductionLeadTime = ShippableDay.Key + (iteration * 5) - DayNumberToCalculate
                    End If
                End If
            Else
                ' Reached when rows were found but none flagged a ship day with the value 1.
                ProductionLeadTime = 0
            End If
        End If
        Return ProductionLeadTime
    End Function

    ''' <summary>
    ''' Counts the days from a load day forward to a ship day inside a seven-day week, wrapping past
    ''' the end of the week. For example, load day 2 and ship day 5 give 3, and load day 5 and ship
    ''' day 1 give 1 + 7 - 5 = 3.
    ''' </summary>
    Private Function ShipCalendarToShipLeadTime(ByVal ShipDayValue As Integer, ByVal LoadDayValue As Integer) As Integer
        Dim ReturnVaue As Integer = 0
        'NOTE : Mon 2:  We want to determin how many days it takes to go from LoadDay to ShipDay
        If LoadDayValue <= ShipDayValue Then
            ReturnVaue = ShipDayValue - LoadDayValue
        Else
            'NOTE:  Mon 6 - Wen 2 = 4 days BUT Wen 2 - mon 6 = 3 days
            ReturnVaue = (ShipDayValue + 7) - LoadDayValue
        End If
        Return ReturnVaue
    End Function

    ''' <summary>
    ''' Returns the largest positive production lead time answered on any window, read through Val
    ''' so a leading number is taken from text. If no window gives a positive value, it returns 7;
    ''' for example, answers of 5, 12 and blank give 12.
    ''' </summary>
    Public Overrides Function GetLeadTimeCommon(ByVal SourceCommon As MIREVELCommon, ByVal BaseLeadTime As Integer) As Integer
        '--------------------------------------------------------------------------------------------------------------------------'
        '    Function:      Retrieves lead time from the common level and also ALL window level OBVIOUSY NOT A WINDOW SCRIPT   '
        '    Parameters:    Common, BaseLeadTime (that which is currently set based on Product Type.)                           '
        '    Returns:        Number of Days for lead time rounded to the Weekly LeadTime                                         '
        '--------------------------------------------------------------------------------------------------------------------------'
        '      Consider each window when determining the leadtime       '
        '--------------------------------------------------------------------------------------------------------------------------'
        GetLeadTimeCommon = 0
        Dim oQ As Question = Nothing
        For Each oW As Window In SourceCommon.Windows
            oQ = CSSharedFunctions.GetQuestion(oW, qgUNITTYPE, "Production Lead Time")
            If oQ IsNot Nothing Then
                If (Val(oQ.CurrentStringValue) > 0) AndAlso GetLeadTimeCommon < Val(oQ.CurrentStringValue) Then
                    GetLeadTimeCommon = CType(Val(oQ.CurrentStringValue), Integer)
                End If
            End If
            ' Cleared so that a window without the question cannot reuse the previous window's
            ' question.
            oQ = Nothing
        Next
        If GetLeadTimeCommon = 0 Then
            'IF NO POCKET DOORS USE STANDARD LEAD TIME
            GetLeadTimeCommon = 7
        End If
    End Function


    ''' <summary>
    ''' Rounds a lead time up to the next multiple of seven: 10 becomes 14, while 14 and 0 stay
    ''' unchanged.
    ''' </summary>
    Private Function FinalizeLeadTime(ByVal CurrentLeadTime As Integer) As Integer
        '--------------------------------------------------------------------------------------------------------------------------'
        '    Function:      Rounds lead time to the Standard Weekly LeadTime    '
        '    Parameters:     CurrentLeadTime                                                                                     '
        '    Returns:        Number of Days for lead time rounded to the Weekly LeadTime                                         '
        '--------------------------------------------------------------------------------------------------------------------------'
        If (CurrentLeadTime Mod 7) > 0 Then
            Return CurrentLeadTime + (7 - (CurrentLeadTime Mod 7))
        Else
            Return CurrentLeadTime
        End If
    End Function

#End Region

End Class
