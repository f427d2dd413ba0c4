' Helper predicates and one measurement routine used by the pricing script, each reading a
' Window's question groups or the current price modifiers. HasXDeluxeAdvantageOptions is the only
' member that touches the database and class state: it reads discount codes from m_Common, looks
' up option rows in the attributes table, and searches both the ocommon argument and
' m_lUnitPriceMods for matching modifiers. The sill and frame predicates compare jamb depth with
' sill depth from the frame group. CustomSlabUseFullPanel checks a width limit, and GetGlassWidth
' turns glass objects or "W x H" answers into a width. The methods do not call each other and keep
' no state between calls.
Imports System
Imports WeltaRia
Imports WeltaRia.VSALibrary
Imports System.Math
Imports ZALDETIA.DataAccess
Imports WeltaRia.CommonColors
Imports WeltaRia.ClassLibrary
Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

#Region " Script for Pricing "

#Region " Functions to shorten the code "
    ''' <summary>
    ''' Returns True when the summed level values of the options for TypeOptions reach
    ''' QtyMinOptions. Each attributes row names one option (attr1) and its level value (attr3). A
    ''' row counts once if a modifier with that name has a value, found either in ocommon or in the
    ''' unit-level containers. For example, if rows "A" (attr3 "1") and "B" (attr3 "2") are both
    ''' present and QtyMinOptions is 2, the total is 3 and the result is True. The discount codes
    ''' can force False without any query.
    ''' </summary>
    Private Function HasXDeluxeAdvantageOptions(ByVal ocommon As NonCS_Pricing.PriceModContainer, ByVal TypeOptions As String, ByVal QtyMinOptions As Integer) As Boolean
        Dim bHasOneOption As Boolean = False
        Dim SQLText As String
        Dim ds As DataSet
        Dim dt As DataTable
        Dim da As PKDataAccess
        Dim iPriceLevel As Integer
        Dim iTempPriceLevels As Integer = 0
        Dim i As Integer
        Dim TempPriceLevel As Integer
        Dim bOptionFound As Boolean
        Dim drOptions As DataRow
        Dim strPMName As String
        ' True means skip the whole calculation and return False; the discount-code checks below
        ' are the only places that set it.
        Dim bRemoeAdvHome As Boolean = False
        '
        ' Checks for discounts to see if we'll skip this calculation
        If IsDiscountCodePresent(m_Common, "Sophistica++") Then
            bRemoeAdvHome = False
        End If
        ' The ElseIf chain sets precedence. "Sophistica--" wins over
        ' "NoSophisticaAdvantagePackage", which wins over "SophisticaAdvantagePackage". If both
        ' "Sophistica--" and "SophisticaAdvantagePackage" are present, the calculation is still
        ' skipped.
        If IsDiscountCodePresent(m_Common, "Sophistica--") Then
            bRemoeAdvHome = True
        ElseIf IsDiscountCodePresent(m_Common, "NoSophisticaAdvantagePackage") Then
            bRemoeAdvHome = True
        ElseIf IsDiscountCodePresent(m_Common, "SophisticaAdvantagePackage") Then
            bRemoeAdvHome = False
        End If

        If bRemoeAdvHome = False Then
            ' Single quotes in TypeOptions are doubled so the value stays one SQL string literal.
            ' Only rows whose attrvalue is 'Y' are returned. Column 0 is the option name and
            ' column 1 is its level value.
            SQLText = "Select attr1,attr3 from attributes where groupID  = 426 and attr2 = '" & Replace(TypeOptions, "'", "''") & "' and attrvalue = 'Y'"
            Try
                da = New PKDataAccess(Me)
                ds = da.ExecuteQuery(SQLText)
                ' A missing result set or one with no tables leaves dt as Nothing. The total then
                ' stays 0, so the result depends only on whether QtyMinOptions is 0 or less.
                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                    dt = ds.Tables(0)
                Else
                    dt = Nothing
                End If
                If Not dt Is Nothing Then
                    For Each drOptions In dt.Rows
                        bOptionFound = False
                        iPriceLevel = 0
                        ' Names are compared upper-cased with every space removed, so "Deluxe
                        ' Trim" matches "DELUXETRIM". The loop does not stop at the first match; a
                        ' later match only sets the same flag and the same level again.
                        For i = 0 To ocommon.lPriceMods.Count - 1
                            If ocommon.lPriceMods(i).Name.ToUpper.Replace(" ", "") = drOptions(0).ToString.ToUpper.Replace(" ", "") Then
                                ' Here only a positive Value counts. In the unit-level search
                                ' below, any nonzero Value counts, including a negative one.
                                If ocommon.lPriceMods(i).Value > 0 Then
                                    bOptionFound = True
                                    iPriceLevel = Val(drOptions(1).ToString)
                                End If
                            End If
                        Next
                        ' The unit-level containers in m_lUnitPriceMods are searched only when
                        ' ocommon had no positive match. This keeps a row from being found twice,
                        ' although the total is guarded by the single flag either way.
                        If bOptionFound <> True Then
                            ' Now checks for other unit level options
                            strPMName = drOptions(0).ToString
                            For Each oPMC As NonCS_Pricing.PriceModContainer In m_lUnitPriceMods
                                For Each objScriptPrice As NonCS_Pricing.ScriptPriceMod In oPMC.lPriceMods
                                    ' For a name containing ":", only the text before the first
                                    ' colon is compared. So "Deluxe Trim:Left" matches an option
                                    ' row named "Deluxe Trim".
                                    If objScriptPrice.Name.Contains(":") Then
                                        If objScriptPrice.Value <> 0 Then
                                            If objScriptPrice.Name.Split(CChar(":"))(0).ToUpper.Replace(" ", "") = drOptions(0).ToString.ToUpper.Replace(" ", "") Then
                                                bOptionFound = True
                                                iPriceLevel = Val(drOptions(1).ToString)
                                            End If
                                        End If
                                    Else
                                        If objScriptPrice.Name.ToUpper.Replace(" ", "") = drOptions(0).ToString.ToUpper.Replace(" ", "") Then
                                            If objScriptPrice.Value <> 0 Then
                                                bOptionFound = True
                                                iPriceLevel = Val(drOptions(1).ToString)
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                        End If
                        ' Each row adds its level once, however many modifiers matched it. Val
                        ' turns a non-numeric attr3 into 0, so such a row adds nothing.
                        If bOptionFound = True Then
                            iTempPriceLevels = iTempPriceLevels + iPriceLevel
                        End If
                    Next
                End If
            Catch ex As Exception
                ' A bare Throw rethrows the same exception with its original stack trace, so any
                ' query or data failure reaches the caller.
                Throw
            End Try
            ' The comparison is inclusive. A total equal to QtyMinOptions gives True, and a
            ' QtyMinOptions of 0 or less gives True even when nothing is found.
            If iTempPriceLevels >= QtyMinOptions Then
                bHasOneOption = True
            End If
        End If
        Return bHasOneOption
    End Function
    ''' <summary>
    ''' Compares strCallwidth with the first two characters of the Call Width dimension's current
    ''' backend name. For a backend name beginning "36", only "36" matches.
    ''' </summary>
    Function IsSlabCallWidth(ByVal oWindow As Window, ByVal strCallwidth As String) As Boolean
        Dim curCallWidthAnsBn As String = ""
        Dim tmpstr As String
        IsSlabCallWidth = False
        tmpstr = oWindow.Dimensions("Call Width").CurrentAnswer.BackendName
        ' A backend name containing "Custom" is never used, so the value compared is built from an
        ' empty string instead.
        If tmpstr.Contains("Custom") = False Then
            curCallWidthAnsBn = tmpstr
        End If
        ' Left returns the whole string when it is shorter than two characters.
        curCallWidthAnsBn = Left(curCallWidthAnsBn, 2)
        If strCallwidth = curCallWidthAnsBn Then
            IsSlabCallWidth = True
        End If
    End Function
    ''' <summary>
    ''' Decides from frame answers whether the sill counts as a sill with horn. A hidden or
    ''' unanswered sill type gives False, because the function ends without a Return and Boolean
    ''' defaults to False. Any exception while reading the questions also gives False.
    ''' </summary>
    Function IsSillWithHorn(ByVal oW As Window) As Boolean
        Dim oQG As QuestionGroup
        Dim oSillType As Question
        Dim strSillType As String
        Dim fJambWidth As Single
        Dim fSillDepth As Single
        Dim fJambExt As Single

        Try
            oQG = oW.QuestionGroups(qgFRAME)
            oSillType = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME_SILLTYPE)
            strSillType = CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME_SILLTYPE)


            If oSillType.Visible AndAlso strSillType <> "" Then
                fJambWidth = CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAMEJAMBDEPTH)
                fSillDepth = CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME_SILLDEPTH)
                ' fJambExt is how far the sill depth exceeds the jamb depth. For example, a sill
                ' depth of 6 on a jamb depth of 4.5625 gives 1.4375.
                fJambExt = fSillDepth - fJambWidth

                ' This exact pair always counts as a horn sill, even though its extension of 2
                ' appears in the list below that would otherwise not qualify.
                If fJambWidth = 4.5625 AndAlso fSillDepth = 6.5625 Then
                    Return True
                End If

                ' A positive extension outside the listed sizes returns True. In the example
                ' above, 1.4375 returns True. An extension of 2 falls through to the question
                ' check, and so does a zero or negative one. The listed constants are exact binary
                ' fractions, so the = tests on Single values match them exactly.
                If fJambExt > 0 AndAlso fJambExt <> 1.25 AndAlso _
                fJambExt <> 1.5 AndAlso fJambExt <> 2 AndAlso _
                fJambExt <> 2.5 AndAlso fJambExt <> 4 Then
                    Return True
                End If

                ' For the remaining cases, the answer is whether the horn length question exists
                ' and is currently visible.
                If Not oQG.Questions("Sill w/Horn Length (tip to tip)") Is Nothing Then
                    Return oQG.Questions("Sill w/Horn Length (tip to tip)").Visible
                End If
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same tests as IsSillWithHorn, with one difference: an extension of exactly 0 returns False
    ''' before the horn-length question is consulted. A negative extension still falls through to
    ''' that question.
    ''' </summary>
    Function IsSillWithHorn2015(ByVal oW As Window) As Boolean
        Dim oQG As QuestionGroup
        Dim oSillType As Question
        Dim strSillType As String
        Dim fJambWidth As Single
        Dim fSillDepth As Single
        Dim fJambExt As Single

        Try
            oQG = oW.QuestionGroups(qgFRAME)
            oSillType = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME_SILLTYPE)
            strSillType = CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME_SILLTYPE)


            If oSillType.Visible AndAlso strSillType <> "" Then
                fJambWidth = CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAMEJAMBDEPTH)
                fSillDepth = CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME_SILLDEPTH)
                fJambExt = fSillDepth - fJambWidth

                If fJambWidth = 4.5625 AndAlso fSillDepth = 6.5625 Then
                    Return True
                End If

                If fJambExt > 0 AndAlso fJambExt <> 1.25 AndAlso _
                fJambExt <> 1.5 AndAlso fJambExt <> 2 AndAlso _
                fJambExt <> 2.5 AndAlso fJambExt <> 4 Then
                    Return True
                End If

                'sill with horn can NOT be WITHOUT Extension
                If fJambExt = 0 Then
                    Return False
                End If

                ' Reached only for a listed extension or a negative one. The horn-length
                ' question's visibility decides the result.
                If Not oQG.Questions("Sill w/Horn Length (tip to tip)") Is Nothing Then
                    Return oQG.Questions("Sill w/Horn Length (tip to tip)").Visible
                End If
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True when a positive sill depth is smaller than the effective jamb width for the
    ''' unit's swing direction. Every missing group, question or answer along the way returns False.
    ''' The effective width starts from Base Jamb Depth, or from Custom Jamb Overall Width when the
    ''' jamb depth answer is "Other (Jamb Extension Included)".
    ''' </summary>
    Function IsFrameExtended(ByVal oW As Window) As Boolean
        Dim oQG As QuestionGroup
        Dim oSillType As Question
        Dim oCurAnswer As Answer
        Dim fJambWidth As Single
        Dim fSillDepth As Single
        Dim fJambExt As Single
        Dim fCustomJambWidth As Single
        Dim fBaseJambDepth As Single
        Dim fJambExtWidth As Single
        Dim iTotalWidth As Single
        Dim strSwingType As String

        If Not oW.QuestionGroups(qgFRAME) Is Nothing Then
            oQG = oW.QuestionGroups(qgFRAME)
            If Not oQG.Questions(qFRAME_SILLTYPE) Is Nothing Then
                If oQG.Questions(qFRAME_SILLTYPE).Visible Then
                    oSillType = oQG.Questions(qFRAME_SILLTYPE)
                    If Not oSillType.CurrentAnswer Is Nothing Then
                        oCurAnswer = oSillType.CurrentAnswer

                        If Not oQG.Questions("Base Jamb Depth") Is Nothing Then
                            fBaseJambDepth = oQG.Questions("Base Jamb Depth").CurrentFloatValue
                            iTotalWidth = fBaseJambDepth
                            fJambWidth = fBaseJambDepth

                            ' The custom overall width replaces the base depth only for that one
                            ' jamb-depth answer. Otherwise the total stays at Base Jamb Depth.
                            If Not oQG.Questions("Custom Jamb Overall Width") Is Nothing AndAlso Not oQG.Questions(qFRAMEJAMBDEPTH) Is Nothing AndAlso (oQG.Questions(qFRAMEJAMBDEPTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)") Then
                                fCustomJambWidth = oQG.Questions("Custom Jamb Overall Width").CurrentFloatValue
                                iTotalWidth = fCustomJambWidth
                                fJambWidth = iTotalWidth
                            End If

                            fJambExtWidth = 0
                            ' The reset is needed because fCustomJambWidth held the overall width
                            ' just above. Without it, a non-custom Outswing unit would subtract
                            ' that overall width at the Outswing step.
                            fCustomJambWidth = 0
                            If Not oQG.Questions("Custom Interior Jamb Extension Width") Is Nothing AndAlso Not oQG.Questions(qFRAMEJAMBDEPTH) Is Nothing AndAlso (oQG.Questions(qFRAMEJAMBDEPTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)") Then
                                fJambExtWidth = oQG.Questions("Custom Interior Jamb Extension Width").CurrentFloatValue
                                ' fCustomJambWidth becomes the part of the overall width that is
                                ' neither base depth nor interior extension. For example, overall
                                ' 7, interior extension 1.5 and base 4.5625 leave 0.9375.
                                fCustomJambWidth = iTotalWidth - fJambExtWidth - fBaseJambDepth
                            End If


                            ' A missing sill depth question or answer gives False rather than a
                            ' comparison against 0.
                            If oQG.Questions(qFRAME_SILLDEPTH) Is Nothing OrElse oQG.Questions(qFRAME_SILLDEPTH).CurrentAnswer Is Nothing Then
                                Return False
                            End If
                            fSillDepth = oQG.Questions(qFRAME_SILLDEPTH).CurrentAnswer.FloatValue

                            If Not oW.QuestionGroups("Unit Type") Is Nothing Then
                                strSwingType = oW.QuestionGroups("Unit Type").Questions("Swing Orientation").CurrentAnswerBackendName
                                ' Inswing removes the interior extension from the total. With the
                                ' numbers above, 7 − 1.5 = 5.5, and a sill depth of 5 gives −0.5,
                                ' so the result is True.
                                If strSwingType = "Inswing" Then
                                    iTotalWidth = iTotalWidth - fJambExtWidth
                                    Dim fJambExten As Single = 0
                                    fJambExten = fSillDepth - iTotalWidth
                                    If fJambExten < 0 And fSillDepth > 0 Then
                                        Return True
                                    Else
                                        Return False
                                    End If
                                ElseIf strSwingType = "Outswing" Then
                                    ' Outswing removes the remaining custom part instead. With the
                                    ' same numbers, 7 − 0.9375 = 6.0625. Without the custom
                                    ' answer, both deductions are 0, so either direction simply
                                    ' tests sill depth < base depth.
                                    iTotalWidth = iTotalWidth - fCustomJambWidth

                                    Dim fJambExten As Single = 0
                                    fJambExten = fSillDepth - iTotalWidth
                                    If fJambExten < 0 And fSillDepth > 0 Then
                                        Return True
                                    Else
                                        Return False
                                    End If
                                End If
                            Else
                                ' Without a Unit Type group the swing is unknown, so the result is
                                ' False. A swing answer other than Inswing or Outswing also ends
                                ' in False, at the final Return.
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns True when the usable width left in the frame is strictly greater than the minimum
    ''' full sidelite panel width. The result is a Boolean boxed in an Object. Windows that are
    ''' Nothing, or whose product type is not 39, give False.
    ''' </summary>
    Function CustomSlabUseFullPanel(ByVal oWindow As Window) As Object

        If oWindow Is Nothing Then Return False
        If oWindow.ProductType <> CType(39, ProductTypes) Then Return False

        Dim fWidth As Single
        Dim bStructureFramedPricing As Boolean
        Dim fWillNotFitPanelSize As Single
        Dim fWillNotFitFrameSize As Single
        Dim fRequiredSelectedPanelHeight As Single
        Dim fJambThickness As Single
        Dim fTmpVal As Single
        Dim iThickness As Single
        Dim fFrameWidth As Double
        Dim oThicknessQ As Question
        Dim strSidleiteGlassSize As String
        Dim oSLSQ As Question
        Dim strAnsBn As String
        Dim oPanelGlassSizeQ As Question
        Dim oSidelitePanelQG As QuestionGroup
        Dim dPanelHeight As Double
        Dim opMultiPurposeQ As Question
        Dim oFrameQG As QuestionGroup
        Dim oSLSTypeQ As Question
        Dim fRequiredFrameWidth As Single
        Dim oUnitTypeQG As QuestionGroup
        Dim oUnitTypeSillQ As Question
        Dim fMaxFullPanelWidth As Single
        fWillNotFitPanelSize = 0
        fJambThickness = 0
        ' Variables for Will Not Fit Calculations 
        fRequiredSelectedPanelHeight = 17.75
        fMaxFullPanelWidth = 14
        fRequiredFrameWidth = 35.75
        fRequiredSelectedPanelHeight = 18.75
        fRequiredFrameWidth = 25
        iThickness = 0
        fWillNotFitPanelSize = 9
        fTmpVal = 0
        ' Width 
        fFrameWidth = oWindow.Dimensions("Frame Width").Value
        oFrameQG = oWindow.QuestionGroups(qgFRAME)
        ' PVC Multipurpose Moulding. 
        opMultiPurposeQ = oFrameQG.Questions("PVC Multipurpose moulding")
        ' Base Jamb - Thickness 
        oThicknessQ = oFrameQG.Questions(qFRAME__JAMB_THICKNESS)
        ' Unit Type QG 
        oUnitTypeQG = oWindow.QuestionGroups("Unit Type")
        oUnitTypeSillQ = oUnitTypeQG.Questions(qUNITTYPE__MULLING_CONSTRUCTION_METHOD)
        ' Sidelite Panel QG 
        oSidelitePanelQG = oWindow.QuestionGroups(qgSIDELITEPANEL)
        oPanelGlassSizeQ = oSidelitePanelQG.Questions(qSIDELITEGLASSSIZE)
        ' Maps the jamb thickness answer to a measured thickness. Any other answer leaves 0, which
        ' makes the deduction below −1.1875 and widens the usable width.
        If oThicknessQ.CurrentAnswerBackendName = "1 1/4""" Then
            iThickness = 1.1875
        ElseIf oThicknessQ.CurrentAnswerBackendName = "1 1/2""" Then
            iThickness = 1.4375
        ElseIf oThicknessQ.CurrentAnswerBackendName = "1 5/8""" Then
            iThickness = 1.625
        End If

        ' Parses the whole or mixed-number part before " x " in the sidelite glass size. For
        ' example, "14 1/2 x 30" gives 14 + 1/2 = 14.5. A single token such as "14" is read
        ' directly with Val.
        strSidleiteGlassSize = oPanelGlassSizeQ.CurrentAnswer.ToString()
        If strSidleiteGlassSize.Contains(" x ") Then
            Dim strAns As String() = Split(strSidleiteGlassSize, " x ")
            Dim strParts As String() = Split(strAns(0).Trim(), " ")
            If UBound(strParts) = 0 Then
                dPanelHeight = Val(strParts(0))
            End If
            If UBound(strParts) > 0 Then
                Dim numAndDenom As String() = Split(strParts(1).Trim(), "/")
                Dim strDenom As String

                strAnsBn = numAndDenom(0)
                strDenom = numAndDenom(1)

                dPanelHeight = Val(strParts(0)) + (Val(strAnsBn) / Val(strDenom))
            End If
        End If
        If oPanelGlassSizeQ.CurrentAnswerBackendName <> "Unanswered" Then
            fWillNotFitPanelSize = dPanelHeight + 2
        End If
        ' Total Cal for WNF 
        If oUnitTypeSillQ.CurrentAnswerBackendName = "Continuous-Structural" Then
            ' Continuous-structural mulling deducts the thickness excess once; other methods
            ' deduct it twice. For example, a frame width of 20 with 1 1/2" jamb (1.4375, so an
            ' excess of 0.25) gives 18.0 here and 17.75 otherwise.
            fMaxFullPanelWidth = fFrameWidth - 1.75 - (iThickness - 1 - 0.1875)
        Else
            fMaxFullPanelWidth = fFrameWidth - 1.75 - 2 * (iThickness - 1 - 0.1875)
        End If
        oSLSTypeQ = oSidelitePanelQG.Questions(qSIDELITESTEELSLAB)
        Dim minimalSidelitePanelWidth As Single = 0
        ' A Flush slab needs 17.75 and any other answer needs 16.75.
        If oSLSTypeQ.CurrentAnswerBackendName = "Flush" Then
            minimalSidelitePanelWidth = 17.75
        Else
            minimalSidelitePanelWidth = 16.75
        End If
        ' The test is strict. In the example above, 17.75 against the Flush minimum gives False,
        ' while the continuous result of 18.0 gives True.
        If fMaxFullPanelWidth > minimalSidelitePanelWidth Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns True only when the sill depth exceeds Base Jamb Depth by exactly 1.25 or exactly 2.
    ''' Any other positive difference, zero, a negative difference or a missing question or answer
    ''' gives False.
    ''' </summary>
    Function IsSillExtended(ByVal oW As Window) As Boolean
        Dim oQG As QuestionGroup
        Dim oSillType As Question
        Dim oCurAnswer As Answer
        Dim fJambWidth As Single
        Dim fSillDepth As Single
        Dim fJambExt As Single

        If Not oW.QuestionGroups(qgFRAME) Is Nothing Then
            oQG = oW.QuestionGroups(qgFRAME)
            If Not oQG.Questions(qFRAME_SILLTYPE) Is Nothing Then
                If oQG.Questions(qFRAME_SILLTYPE).Visible Then
                    oSillType = oQG.Questions(qFRAME_SILLTYPE)
                    If Not oSillType.CurrentAnswer Is Nothing Then
                        oCurAnswer = oSillType.CurrentAnswer

                        If Not oQG.Questions("Base Jamb Depth") Is Nothing Then
                            fJambWidth = oQG.Questions("Base Jamb Depth").CurrentFloatValue
                            fSillDepth = oQG.Questions(qFRAME_SILLDEPTH).CurrentAnswer.FloatValue
                            fJambExt = 0.0
                            ' For example, a sill depth of 6.5625 on a base depth of 4.5625 gives
                            ' 2, so the result is True. A sill depth of 6 gives 1.4375, so the
                            ' result is False.
                            fJambExt = fSillDepth - fJambWidth
                            If fJambExt > 0 Then
                                If fJambExt = 1.25 Or fJambExt = 2 Then
                                    Return True
                                Else
                                    Return False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Works out a glass width, with the method chosen by product type. Type 1 reads the Window's
    ''' glass list. Type 39 reads the glass list for a direct-set sidelite, and otherwise the
    ''' sidelite glass size answer. The other listed types read the door panel glass size answer.
    ''' The result is 0 when nothing applies.
    ''' </summary>
    Private Function GetGlassWidth(ByVal ow As Window) As Single
        GetGlassWidth = 0
        If ow.ProductType = CType(1, ProductTypes) Then
            ' Glass Information is in Window.glass
            If Not ow Is Nothing Then
                If Not ow.glass Is Nothing AndAlso (ow.glass.Count > 0) Then
                    ' Each glass entry with a positive width overwrites the result, so the last
                    ' such entry wins.
                    For glassCount As Integer = 0 To ow.glass.Count - 1
                        If Not ow.glass(glassCount) Is Nothing Then
                            If ow.glass(glassCount).Width > 0 Then
                                GetGlassWidth = ow.glass(glassCount).Width
                            End If
                        End If
                    Next
                End If
            End If
        ElseIf ow.ProductType = CType(39, ProductTypes) Then
            If Not ow.QuestionGroups("Unit Type") Is Nothing Then
                Dim opo As Question
                opo = ow.QuestionGroups("Unit Type").Questions("Operation / Venting")
                If Not ow.QuestionGroups("Unit Type").Questions("Operation / Venting") Is Nothing Then
                    If opo.CurrentAnswerBackendName = "Direct Set Sidelite" Then
                        If Not ow Is Nothing Then
                            If Not ow.glass Is Nothing AndAlso (ow.glass.Count > 0) Then
                                For glassCount As Integer = 0 To ow.glass.Count - 1
                                    If Not ow.glass(glassCount) Is Nothing Then
                                        If ow.glass(glassCount).Width > 0 Then
                                            GetGlassWidth = ow.glass(glassCount).Width
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Else
                        Dim oPanelQG As QuestionGroup
                        Dim oFullPanelGlassSizeQ As Question
                        oPanelQG = ow.QuestionGroups(qgSIDELITEPANEL)
                        If Not oPanelQG Is Nothing Then
                            oFullPanelGlassSizeQ = oPanelQG.Questions(qSIDELITEGLASSSIZE)
                            If Not oFullPanelGlassSizeQ Is Nothing Then
                                Dim strAns As String
                                Dim fwidth As Single
                                ' Size answers are read as "W x H" backend names. Only the part
                                ' before " x " is used as the width; "Custom" answers use the
                                ' custom glass size question's value instead.
                                strAns = oFullPanelGlassSizeQ.CurrentAnswerBackendName
                                If Not strAns Is Nothing Then
                                    If strAns.Contains(" x ") Then
                                        Dim strSelGlassSize As String() = Split(strAns, " x ")
                                        Dim strParts As String() = Split(strSelGlassSize(0).Trim(), " ")
                                        If UBound(strParts) = 0 Then
                                            GetGlassWidth = Val(strParts(0))
                                        End If
                                        If UBound(strParts) > 0 Then
                                            Dim numAndDenom As String() = Split(strParts(1).Trim(), "/")
                                            Dim numStr As String
                                            Dim denomStr As String
                                            denomStr = numAndDenom(0)
                                            numStr = numAndDenom(1)

                                            ' The mixed number is whole part plus the piece before
                                            ' "/" divided by the piece after it. For example, "14
                                            ' 1/2 x 30" gives 14 + 1/2 = 14.5.
                                            GetGlassWidth = Val(strParts(0)) + (Val(denomStr) / Val(numStr))
                                        End If
                                    ElseIf strAns.Contains("Custom") Then
                                        Dim oGlassCustomQ As Question
                                        oGlassCustomQ = oPanelQG.Questions("Sidelite Custom Glass Size")
                                        If Not oGlassCustomQ Is Nothing Then
                                            GetGlassWidth = oGlassCustomQ.CurrentFloatValue
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf ow.ProductType = CType(36, ProductTypes) Or ow.ProductType = CType(31, ProductTypes) Or ow.ProductType = CType(35, ProductTypes) Or ow.ProductType = CType(28, ProductTypes) Or ow.ProductType = CType(38, ProductTypes) Or ow.ProductType = CType(37, ProductTypes) Then

            Dim sidelitePanelQG As QuestionGroup
            Dim sidelitePanelGlassSizeQuestion As Question
            ' These product types take the glass size from the door panel group and its door glass
            ' size question, not from the sidelite group.
            sidelitePanelQG = ow.QuestionGroups(qgDOORPANEL)
            If Not sidelitePanelQG Is Nothing Then
                sidelitePanelGlassSizeQuestion = sidelitePanelQG.Questions(qDOORPANELGLASSSIZE)
                If Not sidelitePanelGlassSizeQuestion Is Nothing Then
                    Dim strAns As String

                    strAns = sidelitePanelGlassSizeQuestion.CurrentAnswerBackendName
                    If Not strAns Is Nothing Then
                        If strAns.Contains(" x ") Then
                            Dim strSidelitePanelSize As String() = Split(strAns, " x ")
                            ' M:Glass size is 26 - 34 1/4 (width x height) 
                            Dim strSParts As String() = Split(strSidelitePanelSize(0).Trim(), " ")
                            If UBound(strSParts) = 0 Then
                                GetGlassWidth = Val(strSParts(0))
                            End If
                            If UBound(strSParts) > 0 Then
                                Dim numAndDenom As String() = Split(strSParts(1).Trim(), "/")
                                Dim numStr As String
                                Dim denomStr As String
                                denomStr = numAndDenom(0)
                                numStr = numAndDenom(1)
                                GetGlassWidth = Val(strSParts(0)) + (Val(denomStr) / Val(numStr))
                            End If
                        ElseIf strAns.Contains("Custom") Then
                            Dim oGlassCustomQ As Question

                            oGlassCustomQ = sidelitePanelQG.Questions("Custom Door Glass Size")
                            If Not oGlassCustomQ Is Nothing Then
                                GetGlassWidth = oGlassCustomQ.CurrentFloatValue
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Series 20 is checked after the product-type branches and overwrites any width they set.
        ' This happens whenever the door panel group and its glass size question exist.
        If ow.SeriesID = 20 Then
            Dim sidelitePanelQG As QuestionGroup
            Dim sidelitePanelGlassSizeQuestion As Question
            sidelitePanelQG = ow.QuestionGroups(qgDOORPANEL)
            If Not sidelitePanelQG Is Nothing Then
                sidelitePanelGlassSizeQuestion = sidelitePanelQG.Questions(qDOORPANELGLASSSIZE)
                If Not sidelitePanelGlassSizeQuestion Is Nothing Then
                    If sidelitePanelGlassSizeQuestion.Visible Then
                        Dim strAns As String
                        strAns = sidelitePanelGlassSizeQuestion.CurrentAnswerBackendName
                        If Not strAns Is Nothing Then
                            If strAns.Contains(" x ") Then
                                Dim strSidelitePanelSize As String() = Split(strAns, " x ")
                                ' M:Glass size is 26 - 34 1/4 (width x height) 
                                Dim strSParts As String() = Split(strSidelitePanelSize(0).Trim(), " ")
                                If UBound(strSParts) = 0 Then
                                    GetGlassWidth = Val(strSParts(0))
                                End If
                                If UBound(strSParts) > 0 Then
                                    Dim numAndDenom As String() = Split(strSParts(1).Trim(), "/")
                                    Dim numStr As String
                                    Dim denomStr As String
                                    denomStr = numAndDenom(0)
                                    numStr = numAndDenom(1)
                                    GetGlassWidth = Val(strSParts(0)) + (Val(denomStr) / Val(numStr))
                                End If
                            ElseIf strAns.Contains("Custom") Then
                                Dim oGlassCustomQ As Question
                                oGlassCustomQ = sidelitePanelQG.Questions("Custom Door Glass Size")
                                If Not oGlassCustomQ Is Nothing Then
                                    GetGlassWidth = oGlassCustomQ.CurrentFloatValue
                                End If
                            End If
                        End If
                    Else   'if the glass size is not visible, use the frame width
                        ' When the glass size question is hidden, the Frame Width dimension
                        ' becomes the result, replacing any earlier value.
                        GetGlassWidth = ow.Dimensions("Frame Width").Value
                    End If
                End If
            End If
        End If
    End Function

#End Region

#End Region

End Class
