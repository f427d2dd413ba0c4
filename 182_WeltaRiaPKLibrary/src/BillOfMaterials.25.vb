Option Strict Off
Option Explicit On

Imports WeltaRia.CommonLibrary
Imports WeltaRia.ClassLibrary
Partial Public Class BillOfMaterials : Inherits GeneratedScript_BillOfMaterials

#Region " Custom Properties "

#End Region

#Region " Custom Script Functions "

    ''' <summary>
    ''' This function will generate the glass description required by IGP
    ''' </summary>
    ''' <param name="oW">Window object to look for the required information</param>
    ''' <returns>Engraved glass description required by IGP</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function GetIGPGlassDescription(ByVal oW As WeltaRia.Window) As String
        Dim sGlassDesc As String = ""
        Dim sSingleDoubleTriple As String = ""
        Dim sGlass As String = ""
        Dim sGlassType As String = ""
        Dim sGlassSurface As String = ""
        Dim sGlassLookType As String = ""
        Dim nGlassWidth As Single
        Dim nGlassHeight As Single
        ' This is the pane thickness printed as "N MM" in every pane code.
        Dim nGlassCode As Integer = 3
        Dim nGrillProfileHorizontal As Single = 0.0
        Dim sGrillType As String = ""

        '************************************************************
        'FINAL GLASS DESCRIPTION
        '      6MM CLEAR PATTERNED 1 WIRE     29 1/4" X 30 1/2" X DOUBLE SEALED UNIT 
        '    3MM LOW E/ARGON 3MM CLEAR - TEMPERED - RECTANGULAR GRILLES INTERCEPT GRAY  
        '              Width                            Height      GRILL DESCRIPTION 
        '
        'PARTS
        '1]GlassSingleDouble
        '2]GlassLookType
        '3]Glass Type (for number)
        '4]Glass Type (For mm thickness)
        '4]Glass Surface for Low E and Grill Type on IGP except shapes
        '5]Simulated divided light type-for rectangular type grille only
        '6]Glass Color Type/GardenDoor Glass
        '1]GLASS TYPE (NUMBER)
        ' oW, sSubSystem, sQuestion, sParamBackendname, sParamName 
        '************************************************************

        Dim sCleanGlassDesc As String = ""
        Call FillGlassDataByWindow(oW, sSingleDoubleTriple, sGlass, sGlassType, sGlassSurface, nGlassWidth, nGlassHeight, nGlassCode, nGrillProfileHorizontal, sGrillType, 1, sCleanGlassDesc)

        '************************************************************
        'GARDEN DOOR GLASS 
        If Not nGrillProfileHorizontal = 0 And Not sSingleDoubleTriple = "SINGLE" Then
            Select Case oW.ProductType
                Case ProductTypes.BayBowWindow, ProductTypes.Door,
                     ProductTypes.PatioDoor, ProductTypes.FrenchPatioDoor,
                     ProductTypes.FrenchSmallPaneDoor, ProductTypes.Window
                    If Not oW.SeriesID = 1 And Not oW.SeriesID = 18 Then
                        Select Case CSSharedFunctions.GetAnswerBackendName(oW, "Garden", "Door Model").ToUpper
                            Case "Cambered Top".ToUpper, "Flat".ToUpper, "Embossed".ToUpper, "Round Top".ToUpper
                                sGlassLookType = "GARDEN (WITH SDL) "
                        End Select
                    End If
            End Select
        End If

        Dim bIsLowE As Boolean = False
        ' Both "LOW E" and "LOW-E" spellings are matched by turning the first into the second
        ' before the test.
        If sGlass.ToUpper.Replace("LOW E", "LOW-E").Contains("LOW-E") Then
            bIsLowE = True
        End If

        Dim sGlassPatterned As String = ""
        Dim sSizeDesc As String = ""
        Dim sGlassDesc2 As String = ""
        Dim sGlassUnitDesc As String = ""
        Dim sSealedUnitDesc As String = ""

        ' A laminated unit is headed as a double sealed unit. Contains is used, so the first
        ' matching test wins.
        If (sSingleDoubleTriple.Contains("DOUBLE") Or sSingleDoubleTriple.Contains("LAMINATED")) Then
            sSealedUnitDesc = "Double Sealed Unit ".ToUpper
        ElseIf sSingleDoubleTriple.Contains("TRIPLE") Then
            sSealedUnitDesc = "Triple Sealed Unit ".ToUpper
        ElseIf sSingleDoubleTriple.Contains("SINGLE") Then
            sSealedUnitDesc = "GLASS "
        End If

        ' Width and height are rounded to 1/16". For example, 29.25 reads 29 1/4".
        sSizeDesc =
            CSSharedFunctions.dec2frac(nGlassWidth, 0.0625) & """ x " & CSSharedFunctions.dec2frac(nGlassHeight, 0.0625) & """"
        If sSingleDoubleTriple <> "SINGLE" Then
            ' Only sealed units carry the grille width as a third dimension.
            sSizeDesc &= " x " & CSSharedFunctions.dec2frac(nGrillProfileHorizontal, 0.0625) & """ "
        Else
            sSizeDesc = sSizeDesc & " "
        End If

        'IGP Desc
        sGlassDesc = sGlass.ToUpper
        ' The low E/argon text is removed because the pane codes below add their own coating and
        ' gas text. Commas go as well, and doubled spaces are collapsed.
        sGlassDesc = _
            sGlassDesc.ToUpper.Replace("LOW-E/ARGON", "").Replace(",", "").Replace("  ", " ")

        'Appending caution glass
        Dim oSurchargeInfo As CSSharedFunctions.IGP_Glass_Surcharge = _
               CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(sGlass)
        Dim sCustomSublites As String

        ' A non-empty custom colour answer replaces the whole glass description. An empty answer
        ' keeps the standard text.
        If sGlass.ToUpper.Contains("CUSTOM") Then
            Select Case oW.ProductType
                Case ProductTypes.Door, ProductTypes.PatioDoor, ProductTypes.BayBowWindow, ProductTypes.FrenchPatioDoor, ProductTypes.FrenchSmallPaneDoor, ProductTypes.EarlyDecoTransom, _
                ProductTypes.Window
                    sCustomSublites = CSSharedFunctions.GetAnswerStringValue(oW, qgGLASS, "Custom Color Type")
                    If Not sCustomSublites = "" Then
                        sGlassDesc = sCustomSublites.ToUpper
                        If sGlassDesc.ToUpper.Contains("LOW-E") Then
                            bIsLowE = True
                        End If
                    End If
            End Select
        End If

        Dim sArgon As String = ""

        ' A non-empty glass surface answer takes over from the glass name in choosing between
        ' ARGON and AIR.
        If sGlassSurface = "" Then
            If sGlass.ToUpper.Contains("LOW-E") Or sGlass.ToUpper.Contains("ARGON") Then
                sArgon = "ARGON"
            Else
                sArgon = "AIR"
            End If
        Else
            If sGlassSurface.ToUpper.Contains("LOW-E") Or sGlassSurface.ToUpper.Contains("ARGON") Then
                sArgon = "ARGON"
            Else
                sArgon = "AIR"
            End If
        End If

        ' A low E glass name, including the "LOW E" spelling that the tests above do not catch,
        ' always forces ARGON. This holds even when the surface answer points to air.
        If bIsLowE Then
            sArgon = "ARGON"
        End If

        ' Collapsing the repeat lets the exact "CLEAR" comparisons below match.
        sGlassDesc = sGlassDesc.Replace("CLEAR CLEAR", "CLEAR")

        'Finally put together the sealed unit desc.
        Dim sGlassCode As String = nGlassCode & " MM"
        Dim sGlassCode2 As String = nGlassCode & " MM"
        Dim sGlassCode3 As String = nGlassCode & " MM CLEAR"
        If sSingleDoubleTriple.Contains("DOUBLE") Or sSingleDoubleTriple.Contains("LAMINATED") Then
            ' A clear outer pane is coated only when argon applies. Any other description is kept,
            ' and the low E text is added after it when argon applies.
            If Not sGlassDesc = "CLEAR" Then
                sGlassCode &= " " & sGlassDesc
                If sArgon = "ARGON" Then
                    sGlassCode &= " Low E 80/70 "
                End If
            Else
                If sArgon = "ARGON" Then
                    sGlassCode &= " Low E 80/70 "
                Else
                    sGlassCode &= " CLEAR"
                End If
            End If
            ' The inner pane is always clear, and the order is inner / gas / outer. For example,
            ' with a 3 mm code, clear glass and argon, this gives "3 MM CLEAR / ARGON / 3 MM Low E
            ' 80/70".
            sGlassCode2 = sGlassCode2 & " CLEAR"
            sGlassUnitDesc = sGlassCode2 & " / " & sArgon & " / " & sGlassCode

        ElseIf sSingleDoubleTriple.Contains("TRIPLE") Then
            If Not sGlassDesc = "CLEAR" Then
                If sArgon = "ARGON" And sGlassDesc = "" Then
                    sGlassCode &= " Low E 80/70 "
                    sGlassCode2 &= " Low E 80/70 "
                Else
                    sGlassCode &= " " & sGlassDesc
                    sGlassCode2 &= " CLEAR"
                End If
            Else
                If sArgon = "ARGON" Then
                    sGlassCode &= " Low E 80/70 "
                    sGlassCode2 &= " Low E 80/70 "
                Else
                    sGlassCode &= " CLEAR"
                    sGlassCode2 &= " CLEAR"
                End If
            End If
            ' A triple unit lists three panes with the gas between each pair. The middle pane is
            ' always clear.
            sGlassUnitDesc = sGlassCode2 & " / " & sArgon & " / " & sGlassCode3 & " / " & sArgon & " / " & sGlassCode
        ElseIf sSingleDoubleTriple.Contains("SINGLE") Then
            ' A single pane has no gas, only the thickness and the glass text.
            sGlassUnitDesc = sGlassCode & " " & sGlassDesc
        End If

        ' Anything that is neither annealed nor laminated is described as tempered.
        If sGlassType.Contains("ANNEALED") Then
            sGlassPatterned = " - Non-Tempered".ToUpper
        ElseIf sGlassType.Contains("LAMINATED") Then
            sGlassPatterned = " - Laminated".ToUpper
        Else
            sGlassPatterned = " - Tempered".ToUpper
        End If

        ' A laminated unit always reads LAMINATED, whatever the glass type.
        If sSingleDoubleTriple.Contains("LAMINATED") Then
            sGlassPatterned = " - LAMINATED"
        End If

        ' Spacer colour applies only to sealed units.
        If Not sSingleDoubleTriple.Contains("SINGLE") Then
            sGlassPatterned &= " intercept gray ".ToUpper
        End If

        'Full Grill Description
        Dim sFullGrilldesc As String = ""
        ' The grille description is built only when a grille width is set.
        If nGrillProfileHorizontal <> 0 Then
            sFullGrilldesc = GenerateGrillDescriptionForPurchase(oW)
        End If

        'pulling red flag out of sizeDesc var
        sGlassDesc2 = " " & sGlassLookType
        If sFullGrilldesc <> "" Then sGlassDesc2 &= " " & sFullGrilldesc


        'strip out RECTANGLE type grills
        If sGrillType <> "" Then
            ' Rectangle grille types are left out of the unit header. Other grille types follow
            ' it.
            If sGrillType.ToUpper.Contains("RECTANGLE") Then
                'do nothing
            Else
                sSealedUnitDesc = sSealedUnitDesc & sGrillType & " "
            End If
        End If


        'Final Description
        sGlassDesc = _
                   sSizeDesc & sSealedUnitDesc & sGlassUnitDesc & sGlassPatterned & sGlassDesc2

        'If True, add per template 

        Dim unittype_templateReq As String = CSSharedFunctions.GetAnswerBackendName(oW, qgUNITTYPE, "Template Required")

        ' The template note is added only when the answer's backend name equals YES, ignoring
        ' case.
        If unittype_templateReq.ToUpper = "YES" Then
            sGlassDesc &= " ACCORDING TO TEMPLATE"
        End If

        sGlassDesc = sGlassDesc.Replace("  ", " ")
        GetIGPGlassDescription = sGlassDesc
    End Function

    ''' <summary>
    ''' This function generates the PO description for all the parts that depend on the glass (GLAS, WIRE) for ROBOVER.
    ''' </summary>
    ''' <param name="ow">Window to calculate the description</param>
    ''' <param name="Params">BOM param</param>
    ''' <returns>string value</returns>
    ''' <remarks>
    ''' PO:           Descripcion:
    ''' GLAS          29" x 29.5" Double Sealed Unit 3MM Low E/ARGON 3MM CLEAR Tempered Glass intercept gray
    ''' BACHE-SEAL   ASSEMBLE AND LOAD FOR 29" x 29.5"
    ''' </remarks>
    Private Function GetPurchaseDescription_SwitchSupplier(ByVal ow As WeltaRia.Window, ByVal Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim _final_purchase_desc As String = ""
        Dim _igp_glass_desc As String = ""
        Dim _robover_glass_desc As String = ""
        Dim _robover_cost As Single = 0.0
        Dim _igp_cost As Single = 0.0

        Try
            'Validate that the current part are setted
            If Not m_oCurrentPart Is Nothing Then

                'Fill the dictionary with the information
                'exist for the current part
                For Each _part_instruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentPart.Instructions
                    ' A later instruction with the same name overwrites an earlier one.
                    Select Case _part_instruction.Name
                        Case "IGP Glass Cost"
                            ' Val reads only a leading number, so non-numeric text gives 0.
                            _igp_cost = CSng(Val(_part_instruction.Value))
                        Case "Robover Glass Cost"
                            _robover_cost = CSng(Val(_part_instruction.Value))
                        Case "IGP Glass Description"
                            _igp_glass_desc = _part_instruction.Value
                        Case "Robover Glass Description"
                            _robover_glass_desc = _part_instruction.Value
                    End Select
                Next
            End If
        Catch ex As Exception
            'Do nothing for now
        End Try

        ' The Robover description instruction is returned as read. It is empty when there is no
        ' current part, no such instruction, or an exception stops the loop.
        _final_purchase_desc = _robover_glass_desc
        'Return the calculated description
        Return _final_purchase_desc
    End Function

    ''' <summary>
    ''' This function returns the Glass description used to buy the glass for vendor Cardianl.
    ''' </summary>
    ''' <param name="ow">Window object to generate the information.</param>
    ''' <returns>string value</returns>
    ''' <remarks>
    ''' Real behevior:
    ''' PO for Cardinal
    ''' IGsize = Actual glass size - .03125/.03125 (Width/Height)
    ''' IGsizefraction = decimals based to 32 of IGsize 
    ''' Grillsizefraction = decimals based to 32 of GrillHorizantalDimension 
    ''' 
    ''' Format to be
    ''' Glass Width" x Glass Height" x GrillWidth" Cutting Tolerance + 0", - 1/32” (Width/Height)
    ''' PO:     Description      
    ''' GLAS    12" x 23 5/32'' x 23/32" CUTTING TOLERANCE + 0" - 1/32" (WIDTH/HEIGHT) 
    ''' </remarks>
    Private Function GetGlassSizeCardinalPurchaseDescription(ByVal ow As WeltaRia.Window) As String
        Dim sGlassDesc As String = ""
        Dim sSingleDoubleTriple As String = ""
        Dim sGlassType As String = ""
        Dim sGlass As String = ""
        Dim sGlassSurface As String = ""
        Dim nGlassWidth As Single
        Dim nGlassHeight As Single
        Dim nGlassCode As Integer = 3
        Dim nGrillProfileHorizontal As Single = 0.0
        Dim sGrillType As String = ""

        'Parts 
        '1]GlassSingleDouble
        '2]GlassLookType
        '3]Glass Type (for number)
        '4]Glass Type (For mm thickness)
        '4]Glass Surface for Low E and Grill Type on IGP except shapes
        '5]Simulated divided light type-for rectangular type grille only
        '6]Glass Color Type/GardenDoor Glass
        '1]GLASS TYPE (NUMBER)
        ' oW, sSubSystem, sQuestion, sParamBackendname, sParamName

        Dim sCleanGlassDesc As String = ""
        ' Glass sizes here are reduced by 1/32" and rounded to 1/32". For example, a height of
        ' 23.1875 reads 23 5/32".
        Call FillGlassDataByWindow(ow, sSingleDoubleTriple, sGlass, sGlassType, sGlassSurface, nGlassWidth, nGlassHeight, nGlassCode, nGrillProfileHorizontal, sGrillType, 2, sCleanGlassDesc)

        'Top of function for cardinal description
        '<glass /frames is being bought from cardinal.  need to format for cutting tolerance.  this is different format than the usual IGP format>
        '&<Dbl Strengthened Safety clear low e/argon Dbl Strengthened Safety clear color>&< grille type (not width/grille depth/position not necessary) with JOIN AS NOTED ON THE SHOP DRAWING>

        'CUTTING TOLERANCE ADDITIONAL DESC ADDED ON 4/3/08
        'Stays as IGSIZE - .03125 / .03125
        'and GRILL SIZE - .03125
        sGlassDesc = CSSharedFunctions.dec2frac(nGlassWidth - 0.03125F, 0.03125F) & """ x " & _
         CSSharedFunctions.dec2frac(nGlassHeight - 0.03125F, 0.03125F) & """"

        'CUTTING TOLERANCE ADDITIONAL DESC ADDED ON 4/3/08
        If sSingleDoubleTriple <> "SINGLE" Then
            ' The grille width gets no 1/32" deduction, only 1/32" rounding.
            sGlassDesc &= " x " & CSSharedFunctions.dec2frac(nGrillProfileHorizontal, 0.03125) & """ "
        Else
            sGlassDesc = sGlassDesc & " "
        End If

        'CUTTING TOLERANCE ADDITIONAL DESC ADDED ON 4/3/08
        sGlassDesc = sGlassDesc & " CUTTING TOLERANCE + 0"", - 1/32"" (Width/Height)"

        ' A single pass collapses runs of two or three spaces only partly.
        GetGlassSizeCardinalPurchaseDescription = sGlassDesc.Replace("  ", " ")
    End Function

#End Region

#Region " Overriden generated code "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Retuns the glass description to otder from robiver.
    ''' </summary>
    ''' <param name="oW">Window object to procces the information</param>
    ''' <returns>String value</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function GetRoboverGlassDescription(ByVal oW As WeltaRia.Window, _
                                        Optional ByVal PartID As Integer = -1, _
                                        Optional ByVal cardinalOverride As Boolean = False) As String

        Dim sGlassDesc As String = ""
        Dim sSingleDoubleTriple As String = ""
        Dim sGlass As String = ""
        Dim sGlassType As String = ""
        Dim sGlassSurface As String = ""
        Dim sGlassLookType As String = ""
        Dim nGlassWidth As Single
        Dim nGlassHeight As Single
        Dim nGlassCode As Integer = 3
        Dim nGrillProfileHorizontal As Single = 0.0
        Dim sGrillType As String = ""

        '************************************************************
        'FINAL GLASS DESCRIPTION
        '      6MM CLEAR PATTERNED 1 WIRE     29 1/4" X 30 1/2" X DOUBLE SEALED UNIT 
        '    3MM LOW E/ARGON 3MM CLEAR - TEMPERED - RECTANGULAR GRILLES INTERCEPT GRAY  
        '              Width                            Height      GRILL DESCRIPTION 
        '
        'PARTS
        '1]GlassSingleDouble
        '2]GlassLookType
        '3]Glass Type (for number)
        '4]Glass Type (For mm thickness)
        '4]Glass Surface for Low E and Grill Type on IGP except shapes
        '5]Simulated divided light type-for rectangular type grille only
        '6]Glass Color Type/GardenDoor Glass
        '1]GLASS TYPE (NUMBER)
        ' oW, sSubSystem, sQuestion, sParamBackendname, sParamName 
        '************************************************************

        Dim _clean_glass_desc As String = ""
        Dim tempPricingLOFException As Boolean = False
        Dim everGreenWILO As Boolean = False

        Call FillGlassDataByWindow(oW, sSingleDoubleTriple, sGlass, sGlassType, sGlassSurface, nGlassWidth, nGlassHeight, nGlassCode, nGrillProfileHorizontal, sGrillType, GlassPricingSupplier.Robover, _clean_glass_desc)

        'Figuring out lof exception here
        'OR We must make glass 1/32" whole on both width and height with a single pane for this part
        Dim _glass_type_name As String = ""
        Dim _glass_answer As WeltaRia.Question
        Select Case oW.SeriesID
            Case 1, 18
                _glass_type_name = ""
                ' The assembly name decides which panel's purchasing question is read. A name with
                ' neither EXTERIOR nor INTERIOR skips that check.
                If m_oCurrentAssembly.Name.ToUpper.Contains("EXTERIOR") Then
                    _glass_type_name = "Exterior Panel Glass Purchasing"
                ElseIf m_oCurrentAssembly.Name.ToUpper.Contains("INTERIOR") Then
                    _glass_type_name = "Interior Panel Glass Purchasing"
                End If
                If _glass_type_name <> "" Then
                    Dim _interior_glass_type As WeltaRia.Question
                    _interior_glass_type = CSSharedFunctions.GetQuestion(oW, qgGLASS, _glass_type_name)

                    ' The purchasing answer counts only if the question exists and is visible.
                    If Not (_interior_glass_type Is Nothing) AndAlso _interior_glass_type.Visible Then

                        If Not _interior_glass_type.CurrentAnswer Is Nothing Then

                            ' A PTOGLASS purchasing answer alone is enough to trigger the
                            ' exception, with no size deduction.
                            If _interior_glass_type.CurrentAnswer.BackendName.ToUpper.Contains("PTOGLASS") Then
                                tempPricingLOFException = True
                            End If
                        End If
                    End If
                End If

                'OTHER GLASS TYPE MANUFACTURED EXCEPTION
                'Specific Glass Type answer - check that glass type  = lowE/argon
                'check that dimensions are custom
                If Not tempPricingLOFException Then
                    _glass_answer = CSSharedFunctions.GetQuestion(oW, qgGLASS, "Exterior Panel Glass Type")
                    Dim _glass_answer2 As WeltaRia.Question
                    _glass_answer2 = CSSharedFunctions.GetQuestion(oW, qgGLASS, "Interior Panel Glass Type")
                    If Not _glass_answer Is Nothing And Not _glass_answer2 Is Nothing Then
                        If Not _glass_answer.CurrentAnswer Is Nothing And Not _glass_answer2.CurrentAnswer Is Nothing Then
                            If _glass_answer.CurrentAnswer.BackendName.ToUpper.Contains("LOWE-PLUS") Or _glass_answer2.CurrentAnswer.BackendName.ToUpper.Contains("LOWE-PLUS") Then
                                ' LOWE-PLUS glass on either panel counts only when the call width
                                ' or call height answer is custom. Both conditions must hold
                                ' before the 1/32" deduction and the flags are set.
                                If oW.Dimensions("Call Width").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") Or oW.Dimensions("Call Height").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") Then
                                    tempPricingLOFException = True
                                    everGreenWILO = True
                                    ' The flag set on the line above is what stops the
                                    ' cardinalOverride branch further down from deducting again.
                                    nGlassWidth = nGlassWidth - 0.03125
                                    nGlassHeight = nGlassHeight - 0.03125
                                End If
                            End If
                        End If
                    End If
                End If

            Case 2, 4, 5, 6, 19, 21, 22, 23, 24
                _glass_type_name = ""

                ' Every series in this group reads the same purchasing question.
                _glass_type_name = "Glass Purchasing"

                If _glass_type_name <> "" Then
                    Dim _glass_purchasing_type As WeltaRia.Question
                    _glass_purchasing_type = CSSharedFunctions.GetQuestion(oW, qgGLASS, _glass_type_name)

                    If Not (_glass_purchasing_type Is Nothing) AndAlso _glass_purchasing_type.Visible Then
                        If Not _glass_purchasing_type.CurrentAnswer Is Nothing Then
                            If _glass_purchasing_type.CurrentAnswer.BackendName.ToUpper.Contains("PTOGLASS") Then

                                tempPricingLOFException = True

                            End If
                        End If
                    End If
                End If

                If Not tempPricingLOFException Then
                    Dim _glass_type_answer As WeltaRia.Question
                    _glass_type_answer = CSSharedFunctions.GetQuestion(oW, qgGLASS, "Glass Type")
                    If Not _glass_type_answer Is Nothing Then
                        If Not _glass_type_answer.CurrentAnswer Is Nothing Then
                            If _glass_type_answer.CurrentAnswer.BackendName.ToUpper.Contains("LOWE-PLUS") Then
                                If oW.Dimensions("Call Width").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") Or oW.Dimensions("Call Height").CurrentAnswer.BackendName.ToUpper.Contains("CUSTOM") Then
                                    tempPricingLOFException = True
                                    everGreenWILO = True
                                    'taking off 1/32 from call height/call width to display in buy description
                                    nGlassWidth = nGlassWidth - 0.03125
                                    nGlassHeight = nGlassHeight - 0.03125
                                End If
                            End If
                        End If
                    End If
                End If
            Case Else
                'pass for now
        End Select

        ' Under the exception, a double or laminated unit is bought for parts 75 and 76 as a
        ' single pane with no grille width. Part 75 is also forced to clear glass. Other parts
        ' keep the sealed unit.
        If tempPricingLOFException = True Then
            If sSingleDoubleTriple.Contains("DOUBLE") Or sSingleDoubleTriple.Contains("LAMINATED") Then
                Select Case PartID
                    Case 76
                        nGrillProfileHorizontal = 0.0
                        sSingleDoubleTriple = "SINGLE"
                    Case 75
                        nGrillProfileHorizontal = 0.0
                        sSingleDoubleTriple = "SINGLE"
                        sGlass = "CLEAR"
                End Select
            End If
        End If

        If Not nGrillProfileHorizontal = 0 And Not sSingleDoubleTriple = "SINGLE" Then
            Select Case oW.ProductType
                Case ProductTypes.BayBowWindow, ProductTypes.Door, ProductTypes.PatioDoor, ProductTypes.FrenchPatioDoor, ProductTypes.FrenchSmallPaneDoor, ProductTypes.Window
                    If Not oW.SeriesID = 1 And Not oW.SeriesID = 18 Then
                        Select Case CSSharedFunctions.GetAnswerBackendName(oW, "Garden", "Door Model").ToUpper
                            Case "Cambered Top".ToUpper, "Flat".ToUpper, "Embossed".ToUpper, "Round Top".ToUpper
                                sGlassLookType = "GARDEN (WITH SDL) "
                        End Select
                    End If
            End Select
        End If

        Dim bIsLowE As Boolean = False
        If sGlass.ToUpper.Replace("LOW E", "LOW-E").Contains("LOW-E") Then
            bIsLowE = True
        End If

        Dim sGlassPatterned As String = ""
        Dim sSizeDesc As String = ""
        Dim sGlassDesc2 As String = ""
        Dim sGlassUnitDesc As String = ""
        Dim sSealedUnitDesc As String = ""

        If (sSingleDoubleTriple.Contains("DOUBLE") Or sSingleDoubleTriple.Contains("LAMINATED")) Then
            sSealedUnitDesc = "Double Sealed Unit ".ToUpper
        ElseIf sSingleDoubleTriple.Contains("TRIPLE") Then
            sSealedUnitDesc = "Triple Sealed Unit ".ToUpper
        ElseIf sSingleDoubleTriple.Contains("SINGLE") Then
            sSealedUnitDesc = "GLASS "
        End If

        'SIZE DESCRIPTION IN INCHES AND FRACTIONS
        Dim nSquareMeters As Single 'Total area of glass
        Dim sTempSizeDesc As String = ""

        'When buying for Cardinal the 1/32" truncation only needs to happen once
        If everGreenWILO = False And cardinalOverride = True Then
            ' Both the early exception branch and this override take 1/32" off. The everGreenWILO
            ' flag keeps the deduction from happening twice. For example, 23.1875 becomes
            ' 23.15625, which reads 23 5/32".
            nGlassWidth = nGlassWidth - 0.03125
            nGlassHeight = nGlassHeight - 0.03125
        End If

        ' Once 1/32" has been taken off, the size is rounded to 1/32" so the deduction shows. With
        ' 1/16" rounding, 23 5/32" could round back to a neighbouring sixteenth.
        If everGreenWILO = True Or cardinalOverride = True Then
            sTempSizeDesc = _
                   CSSharedFunctions.dec2frac(nGlassWidth, 0.03125) & """ x " & CSSharedFunctions.dec2frac(nGlassHeight, 0.03125) & """"
        Else
            sTempSizeDesc = _
                CSSharedFunctions.dec2frac(nGlassWidth, 0.0625) & """ x " & CSSharedFunctions.dec2frac(nGlassHeight, 0.0625) & """"
        End If

        ' Metric sizes come first, with midpoint values rounded to even.
        sSizeDesc = _
            CStr(CSSharedFunctions.UnitOfMeasureConversion(nGlassWidth, CSSharedFunctions.LenghtUnitType.Inch, CSSharedFunctions.LenghtUnitType.Millimeter, MidpointRounding.ToEven)) & " mm x " _
            & CStr(CSSharedFunctions.UnitOfMeasureConversion(nGlassHeight, CSSharedFunctions.LenghtUnitType.Inch, CSSharedFunctions.LenghtUnitType.Millimeter, MidpointRounding.ToEven)) & " mm"


        'SIZE DESCRIPTION IN SQUARE METERS
        nSquareMeters = CSSharedFunctions.GetRoboverSquareMeters(nGlassWidth, nGlassHeight, CSSharedFunctions.LenghtUnitType.Inch)
        ' The area text follows the current culture's number format.
        sSizeDesc &= " (" & nSquareMeters.ToString & " m²)"

        If sSingleDoubleTriple <> "SINGLE" Then
            ' The grille width is given in millimetres and in 1/16" fractions.
            sSizeDesc = _
               sSizeDesc & " x " & CSSharedFunctions.UnitOfMeasureConversion(nGrillProfileHorizontal, CSSharedFunctions.LenghtUnitType.Inch, CSSharedFunctions.LenghtUnitType.Millimeter, MidpointRounding.ToEven) & " mm (" & CSSharedFunctions.dec2frac(nGrillProfileHorizontal, 0.0625) & """) "
        Else
            sSizeDesc = sSizeDesc & " "
        End If

        'Robover Desc
        sGlassDesc = sGlass.ToUpper
        ' Under the exception, "LOW-E/ARGON" is rewritten to "Low E LOF" instead of being removed.
        ' Without the exception, the pane codes below supply the low E text.
        If Not tempPricingLOFException Then
            sGlassDesc = sGlassDesc.ToUpper.Replace("LOW-E/ARGON", "").Replace(",", "").Replace("  ", " ")
        Else
            sGlassDesc = sGlassDesc.ToUpper.Replace("LOW-E/ARGON", "Low E LOF").Replace(",", "").Replace("  ", " ")
        End If

        'Appending caution glass
        Dim oSurchargeInfo As CSSharedFunctions.IGP_Glass_Surcharge = _
               CSSharedFunctions.Get_IGP_Glass_Surcharge_Type(sGlass)
        Dim sCustomColorType As String
        Dim impact_desc As String

        If sGlass.ToUpper.Contains("CUSTOM") Then
            Select Case oW.ProductType
                Case ProductTypes.Door, ProductTypes.PatioDoor, ProductTypes.BayBowWindow, ProductTypes.FrenchPatioDoor, ProductTypes.FrenchSmallPaneDoor, ProductTypes.EarlyDecoTransom, _
                ProductTypes.Window
                    sCustomColorType = CSSharedFunctions.GetAnswerStringValue(oW, qgGLASS, "Custom Color Type")
                    If Not sCustomColorType = "" Then
                        sGlassDesc = sCustomColorType.ToUpper
                        If sGlassDesc.ToUpper.Contains("LOW-E") Then
                            bIsLowE = True
                        End If
                    End If

                    '#221
                Case ProductTypes.Transom
                    ' Transoms take their custom text from the sidelite panel question instead of
                    ' the custom colour type.
                    impact_desc = CSSharedFunctions.GetAnswerStringValue(oW, qgSIDELITEPANEL, "Custom Sidelite Glass Description")
                    If Not impact_desc = "" Then
                        sGlassDesc = impact_desc.ToUpper
                        If sGlassDesc.ToUpper.Contains("LOW-E") Then
                            bIsLowE = True
                        End If
                    End If
                Case 1, 35, 36, 28, 31, 37, 38, 110
                    Dim door_glass_default As String = CSSharedFunctions.GetAnswerStringValue(oW, qgDOORPANEL, "Custom Glass Description")
                    If Not door_glass_default = "" Then
                        sGlassDesc = door_glass_default.ToUpper
                        If sGlassDesc.ToUpper.Contains("LOW-E") Then
                            bIsLowE = True
                        End If
                    End If
            End Select
        End If

        'Need the string to represent the argon
        Dim sArgon As String = ""
        If sGlassSurface = "" Then
            If sGlass.ToUpper.Contains("LOW-E") Or sGlass.ToUpper.Contains("ARGON") Then
                sArgon = "ARGON"
            Else
                sArgon = "AIR"
            End If
        Else
            If sGlassSurface.ToUpper.Contains("LOW-E") Or sGlassSurface.ToUpper.Contains("ARGON") Then
                sArgon = "ARGON"
            Else
                sArgon = "AIR"
            End If
        End If


        If bIsLowE Then
            sArgon = "ARGON"
        End If

        sGlassDesc = sGlassDesc.Replace("CLEAR CLEAR", "CLEAR")

        'Finally put together the sealed unit desc.
        Dim sGlassCode As String = nGlassCode & " MM"
        Dim sGlassCode2 As String = nGlassCode & " MM"
        Dim sGlassCode3 As String = nGlassCode & " MM CLEAR"

        'Bumping change for LOF exemption on low E cases for SH2
        Select Case oW.SeriesID
            ' For these series, the middle pane of a triple unit carries the LOF coating on
            ' surface #3. The non-clear, non-argon branch below sets it back to plain clear.
            Case 2, 4, 5, 6, 19, 21, 22, 23, 24
                sGlassCode3 = nGlassCode & " MM LOW E LOF SURFACE #3"
            Case Else
                'pass for now
        End Select

        ' Laminated is tested before double so that a laminated unit gets the TEMPERED / LAMINATED
        ' pane tags. The earlier description treats the two the same.
        If sSingleDoubleTriple.Contains("LAMINATED") Then

            'FINAL
            ''    Minimum = 3-MM TEMPERED CLEAR/ARGON/3 -MM CLEAR LAMINATED 
            '2-5-07

            If sArgon = "ARGON" Then
                sGlassCode2 = sGlassCode2 & " Low E LOF"
            Else
                sGlassCode2 = sGlassCode2 & " CLEAR"
            End If

            ' An empty or blank glass description prints as CLEAR here, so the outer pane is never
            ' just "3 MM".
            If Trim(sGlassDesc) = "" Then
                sGlassCode = sGlassCode & " CLEAR"
            Else
                sGlassCode = sGlassCode & " " & sGlassDesc
            End If
            sGlassUnitDesc = sGlassCode2 & " TEMPERED" & " / " & sArgon & " / " & sGlassCode & " LAMINATED"

        ElseIf sSingleDoubleTriple.Contains("DOUBLE") Then

            If sArgon = "ARGON" Then
                sGlassCode2 = sGlassCode2 & " Low E LOF"
            Else
                sGlassCode2 = sGlassCode2 & " CLEAR"
            End If

            'Sglass code
            If Trim(sGlassDesc) = "" Then
                sGlassCode = sGlassCode & " CLEAR"
            Else
                sGlassCode = sGlassCode & " " & sGlassDesc
            End If
            sGlassUnitDesc = sGlassCode2 & " / " & sArgon & " / " & sGlassCode
        ElseIf sSingleDoubleTriple.Contains("TRIPLE") Then
            If Not sGlassDesc = "CLEAR" Then
                ' With argon and no glass description, only the outer pane gets the coating
                ' (surface #5), and the inner pane stays clear.
                If sArgon = "ARGON" And sGlassDesc = "" Then
                    sGlassCode = sGlassCode & " LOW E LOF SURFACE #5 "
                    sGlassCode2 = sGlassCode2 & " CLEAR "
                Else
                    'FINAL 3-2-06
                    '    Minimum = 3 MM TEMPERED CLEAR + HD CLEAR/ARGON/3 MM CLEAR/ARGON/3 MM CLEAR
                    'PO GLAS triple for 3 mm clear
                    sGlassCode = sGlassCode & " " & sGlassDesc
                    ' The middle pane is reset to a fixed "3 MM CLEAR" here, whatever value
                    ' nGlassCode holds.
                    sGlassCode3 = "3 MM CLEAR"
                    sGlassCode2 = sGlassCode2 & " CLEAR"

                End If
            Else
                If sArgon = "ARGON" Then
                    sGlassCode = sGlassCode & " Low E LOF "
                    sGlassCode2 = sGlassCode2 & " Low E LOF "
                Else
                    sGlassCode = sGlassCode & " CLEAR"
                    sGlassCode2 = sGlassCode2 & " CLEAR"
                End If
            End If
            sGlassUnitDesc = sGlassCode2 & " / " & sArgon & " / " & sGlassCode3 & " / " & sArgon & " / " & sGlassCode
        ElseIf sSingleDoubleTriple.Contains("SINGLE") Then
            sGlassUnitDesc = sGlassCode & " " & sGlassDesc
        End If

        'FINAL 1-19-07
        'PAGE 2 PARAGRAPH 6
        'PLEASE SEE ATTACHED. <needs to say tempered when combined with low E/argon.  single pane clear glass laminated with 2.28 mm annealed float clear glass> 07/01/08
        If sGlassType.Contains("ANNEALED") Then
            sGlassPatterned = " - Non-Tempered".ToUpper
        ElseIf sGlassType.Contains("LAMINATED") Then
            '        <needs to say tempered when combined with low E/argon.  
            '        single pane clear glass laminated with 2.28 mm annealed float clear glass>
            'switching to NOT Bothering with row above (problem for triple report: this isn't triple but may be triple glass look type)
            If sSingleDoubleTriple.Contains("LAMINATED") Then
                'Bothering with row above (problem for triple report: this isn't triple but may be triple glass look type)
            Else
                sGlassPatterned = " - Laminated".ToUpper
            End If

        Else
            sGlassPatterned = " - Tempered".ToUpper
        End If

        If Not sSingleDoubleTriple.Contains("SINGLE") Then
            sGlassPatterned &= " intercept gray ".ToUpper
        End If

        'Full Grill Description
        Dim sFullGrilldesc As String = ""
        If nGrillProfileHorizontal <> 0 Then
            sFullGrilldesc = GenerateGrillDescriptionForPurchase(oW)
        End If

        'pulling red flag out of sizeDesc var
        sGlassDesc2 = " " & sGlassLookType
        If sFullGrilldesc <> "" Then sGlassDesc2 &= " " & sFullGrilldesc

        'strip out RECTANGLE type grills
        If sGrillType <> "" Then
            If sGrillType.ToUpper.Contains("RECTANGLE") Then
                'do nothing
            Else
                sSealedUnitDesc = sSealedUnitDesc & sGrillType & " "
            End If
        End If

        'per board request remove garden doors
        If tempPricingLOFException = True Then
            ' Under the exception, the garden look and grille description are dropped.
            sGlassDesc2 = ""
        End If

        'Final Description
        Dim template_append As String = ""

        If CSSharedFunctions.GetAnswerBackendName(oW, qgUNITTYPE, "Template Required").ToUpper = "YES" Then
            template_append = " ACCORDING To TEMPLATE"
        End If

        ' With cardinalOverride, only the inch fractions are given, with no metric size or area.
        If cardinalOverride = False Then
            ' The inch-fraction size is put in front only when the rest of the text, with double
            ' spaces collapsed, fits in 146 characters less the length of that size text. For
            ' example, a 20-character size leaves 126 for the rest. Otherwise only the metric size
            ' is kept.
            If (sSizeDesc & sSealedUnitDesc & sGlassUnitDesc & sGlassPatterned & sGlassDesc2 & template_append).Replace("  ", " ").Length <= 146 - sTempSizeDesc.Length Then
                'Are we too long to add the inches and fractions at the front?
                sGlassDesc = _
                   sSizeDesc & " (" & sTempSizeDesc & ") " & sSealedUnitDesc & sGlassUnitDesc & sGlassPatterned & sGlassDesc2 & template_append
                'Else do nothing, no more checking here...
            Else
                sGlassDesc = _
                     sSizeDesc & sSealedUnitDesc & sGlassUnitDesc & sGlassPatterned & sGlassDesc2 & template_append
            End If
        Else
            ''CUTTING TOLERANCE ADDITIONAL DESC ADDED ON 4/3/08
            sGlassDesc = _
            sTempSizeDesc & " " & sSealedUnitDesc & sGlassUnitDesc & sGlassPatterned & sGlassDesc2 _
            & template_append
        End If

        'lag wire tracking
        If Not _clean_glass_desc = "" Then
            ' The clean glass text is appended last in every format.
            sGlassDesc = sGlassDesc & " " & _clean_glass_desc
        End If

        ' Each pass turns a pair of spaces into one, so a run of three becomes two. A second pass
        ' is needed to bring runs of up to four spaces down to one.
        sGlassDesc = sGlassDesc.Replace("  ", " ")
        sGlassDesc = sGlassDesc.Replace("  ", " ")

        GetRoboverGlassDescription = sGlassDesc
    End Function

#End Region
End Class
