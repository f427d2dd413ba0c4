' Decides whether a pricing discount bucket may be applied to one unit by testing each of the
' bucket's pipe-separated filter codes against the unit. The tests look at product type, series,
' configured answers, dimensions, the active price book, the quote's project name and quick-sell
' state. The codes combine as a logical AND: the first code whose test fails ends the check with
' False, and True comes back only after every code has passed or been ignored. Codes that match no
' test pass silently, and any exception raised while testing becomes False. Transom units and
' units whose ProductTypeID is 1 skip every test unless the caller opts in through the optional
' flag.
Imports WeltaRia.DataAccess
Imports WeltaRia.PKLibrary.CSSharedFunctions
Imports ZALDETIA.Services


Partial Public Class Pricing
    Inherits GeneratedScript_Pricing



#Region "Bucket Filtering"

    ''' <summary>
    ''' Returns True when every code in bucketFilterCodes accepts oWindow. Neither ByRef argument is
    ''' reassigned here. AllowDirectSetToBeFiltered only matters for transoms and ProductTypeID 1
    ''' units; its default of False lets those units take any bucket unfiltered.
    ''' </summary>
    Private Function IsDiscountBucketApplicable(ByRef oWindow As Window,
                                                ByRef bucketFilterCodes As String,
                                                Optional AllowDirectSetToBeFiltered As Boolean = False) As Boolean

        ' The whole body runs inside this Try, so a failing lookup, a Nothing answer string or a
        ' badly formed code falls to the empty Catch and then to the final Return False. Examples
        ' are a Nothing bucketFilterCodes or a non-numeric PATIO-JAMBDEPTH value. The bucket is
        ' rejected instead of raising.
        Try
            ' Uppercasing the whole string once means every Case label and prefix below must be
            ' written in upper case; the later btCode.ToUpper calls change nothing. Splitting
            ' "DOUBLE|PVC|H2015" gives three codes. An empty string or a trailing "|" yields an
            ' empty code, which matches no test and so passes; an empty filter therefore applies
            ' the bucket to every unit that reaches the loop.
            Dim arrFilterCodes = bucketFilterCodes.ToUpper.Split("|")
            ' filterPass is set once before the loop and never changed inside it, so the loop
            ' either tests all codes or none.
            Dim filterPass As Boolean = True

            '-------------------------------------------
            'Any logic added in here needs to be added to IsModifierApplicable as well
            '-------------------------------------------

            'Step 1. Find bucket filter code that matches bucket criteria data
            'Step 2. If found, use function found in case statement below to determine if bucket should be considered for window

            'WARNING: PA and IL format GS Disc differently. Products that are shared between PA and IL don't need
            'shared bucket filter codes, as long as they use "COM|", "PRO|PA-GSD|" or "IL-GSD|" as the first 
            'part of their filter. If they have two series, then do the following:
            '1. Make sure the main series uses "COM|", "PRO|PA-GSD|", or "IL-GSD|" as the filter.
            '2. For the 2nd(,3rd, etc.) series, add a filter in the standard format for the other state (PA or IL), so add either "IL-GSD|" or "PA-GSD|".
            '   The rest of the series filter will still be the correct code (all GSD833"+ for instance).
            '   That way PA and IL products will calculate correctly.

            If oWindow.SeriesName = "Transom" Or oWindow.ProductTypeID = 1 Then
                ' For a transom or a ProductTypeID 1 unit, filterPass takes the flag's value. With
                ' the flag False, the loop body is skipped for every code and the function reaches
                ' Return True, so the bucket applies whatever its filter says.
                If AllowDirectSetToBeFiltered = False Then
                    filterPass = False
                Else
                    filterPass = True
                End If
            End If

            ' Each code is tested on its own. A passing test either does nothing or uses Continue
            ' For, and both move on to the next code. A failing test returns False at once, so
            ' later codes are never evaluated.
            For Each btCode As String In arrFilterCodes

                ' When filterPass is False, every code is skipped, not only the ones that would
                ' fail.
                If filterPass Then
                    ' Exact code names are matched first, and only a code equal to none of the
                    ' labels reaches Case Else, where prefix and substring tests run. So
                    ' "JAMBDEPTH" hits its empty case below, while "PATIO-JAMBDEPTH:6.5" goes to
                    ' Case Else.
                    Select Case btCode
                        ' SP, COM/PRO, PP, ONSTOCKPROG and QCSTOCKPROG all read the same unit-type
                        ' answer and need an exact backend name. An empty Then arm is a pass.
                        ' "COM" and "PRO" share one test, so either code accepts the same units.
                        Case "SP"
                            If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_COMMODITYDOOR) = "SPECIAL ORDER" Then
                            Else
                                Return False
                            End If
                        Case "COM", "PRO"
                            If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_COMMODITYDOOR) = "COMMODITY DOOR" Then
                            Else
                                Return False
                            End If
                        Case "PP"
                            If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_COMMODITYDOOR) = "PROMO PLUS" Then
                            Else
                                Return False
                            End If
                        Case "ONSTOCKPROG"
                            ' The literal is uppercased before comparing but the backend name is
                            ' not, so it matches only if the answer's backend name is stored in
                            ' upper case.
                            If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_COMMODITYDOOR) = "Commodity Stock Program ON".ToUpper Then
                            Else
                                Return False
                            End If
                        Case "QCSTOCKPROG"
                            If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_COMMODITYDOOR) = "Commodity Stock Program QC".ToUpper Then
                            Else
                                Return False
                            End If
                        ' The product-type codes from SIDELITE to QUAD each accept a fixed set of
                        ' ProductTypes values. SIDELITE, DOUBLE, TRIPLE and QUAD accept two types
                        ' each; SINGLE, TERRACE and GARDEN accept one.
                        Case "SIDELITE" : If oWindow.ProductType = ProductTypes.SidelineDirectSet OrElse oWindow.ProductType = ProductTypes.SidelineOutSwing Then Else Return False
                        Case "SINGLE" : If oWindow.ProductType = ProductTypes.Door Then Else Return False
                        Case "DOUBLE" : If oWindow.ProductType = ProductTypes.DoubleEntrance OrElse oWindow.ProductType = ProductTypes.DoubleEntranceswing Then Else Return False
                        Case "TERRACE" : If oWindow.ProductType = ProductTypes.Patio Then Else Return False
                        Case "GARDEN" : If oWindow.ProductType = ProductTypes.Window Then Else Return False
                        Case "TRIPLE" : If oWindow.ProductType = ProductTypes.TripleEntrance OrElse oWindow.ProductType = ProductTypes.TripleEntranceswing Then Else Return False
                        Case "QUAD" : If oWindow.ProductType = ProductTypes.Quadrentrance OrElse oWindow.ProductType = ProductTypes.Quadrentranceswing Then Else Return False
                        ' ODY, REN, BVE and BVP test SeriesID against two numeric IDs each, while
                        ' OWS, LUM, 2P2, STR and SOP compare SeriesName text exactly. An empty
                        ' Case arm is a pass.
                        Case "ODY"
                            Select Case oWindow.SeriesID
                                Case 5, 21
                                Case Else : Return False
                            End Select
                        Case "OWS" : If oWindow.SeriesName = "Odyssey Select" Then Else Return False
                        Case "REN"
                            Select Case oWindow.SeriesID
                                Case 4, 22
                                Case Else : Return False
                            End Select
                        Case "BVE"
                            Select Case oWindow.SeriesID
                                Case 2, 23
                                Case Else : Return False
                            End Select
                        Case "BVP"
                            Select Case oWindow.SeriesID
                                Case 19, 24
                                Case Else : Return False
                            End Select
                        Case "LUM" : If oWindow.SeriesName = "Luma" Then Else Return False
                        Case "2P2" : If oWindow.SeriesName = "2Plus2" Then Else Return False
                        Case "STR" : If oWindow.SeriesName = "Gold Entranceways" Then Else Return False
                        Case "SOP" : If oWindow.SeriesName = "Platinum Entranceways" Then Else Return False
                        ' PVC accepts the union of the IDs used by ODY, REN, BVE and BVP plus ID
                        ' 6, so a unit that passes any of those four also passes PVC.
                        Case "PVC"
                            Select Case oWindow.SeriesID
                                Case 2, 4, 5, 6, 19, 21, 22, 23, 24
                                Case Else : Return False
                            End Select

                        ' The three spellings are synonyms and accept only the Luma and 2Plus2
                        ' series. These are the same two series the patio glass codes below treat
                        ' as having separate exterior and interior panels.
                        Case "ALUMINUM", "ALUMINIUM", "ALU"
                            If oWindow.SeriesName = "Luma" OrElse oWindow.SeriesName = "2Plus2" Then Else Return False

                        ' The branding codes read a different unit-type question from the SP/COM
                        ' group, so one code from each group can be combined; "COM|CLASSIC" needs
                        ' both answers to match.
                        Case "CLASSIC" : If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_PRODUCTBRANDING) = "CLASSIC" Then Else Return False
                        Case "NUANCE" : If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_PRODUCTBRANDING) = "NUANCE" Then Else Return False
                        Case "OMEGA" : If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_PRODUCTBRANDING) = "OMEGA" Then Else Return False
                        Case "OREANA" : If GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE_PRODUCTBRANDING) = "OREANA" Then Else Return False
                        ' H2015 and H2009 gate on this class's price book field. H2015 passes only
                        ' when m_iPriceBookID is 8 and H2009 only when it is 1, so any other price
                        ' book rejects buckets carrying either code.
                        Case "H2015" : If m_iPriceBookID = 8 Then Else Return False
                            'Brand Option Found in Cost Book or Price Book, H2009 is correct
                        Case "H2009" : If m_iPriceBookID = 1 Then Else Return False
                        ' NO-QS rejects the unit when IsPreferedSelection_AnyUnit is True for its
                        ' parent. A unit with no ParentCommon skips the check and passes.
                        Case "NO-QS"
                            'If Quick Sell exists, we filter out windows for the 
                            'DEALER to NOT allow them to get at less than list prices  
                            If oWindow.ParentCommon IsNot Nothing Then
                                If IsPreferedSelection_AnyUnit(oWindow.ParentCommon) = True Then Return False
                            End If
                        Case "UNOQS"
                            'To actually create a Quick Sell Bucket adjustment allow it to apply to the selection that 
                            'can import it again or we filter it out because it was added to the Quote via QS screen 
                            If IsPreferedSelection(oWindow) = False Then Else Return False
                        ' UNOQS and QS-ONLY are exact opposites on IsPreferedSelection(oWindow),
                        ' so a filter listing both can never pass. NO-QS differs by looking at the
                        ' parent rather than this unit.
                        Case "QS-ONLY"
                            'If Quick Sell exists, we filter out windows for the 
                            'DEALER to not modify them  
                            If IsPreferedSelection(oWindow) = True Then Else Return False
                        Case "GS-SDLT" 'Only apply GTW DecliteMultiplier to Units with DecliteSidelites
                            ' GS-SDLT and GS-MLT split units on the same
                            ' GetDecliteMultiplier_IsDecliteSideliteSize result, so every unit
                            ' passes exactly one of the two.
                            If GetDecliteMultiplier_IsDecliteSideliteSize(oWindow) = True Then Else Return False
                        Case "GS-MLT" 'DO NOT Apply GTW DecliteMultiplier to Units with DecliteSidelites
                            If GetDecliteMultiplier_IsDecliteSideliteSize(oWindow) = False Then Else Return False
                        Case "SKU" 'Only Apply to windows that have a SKU
                            ' SKU passes when the group UPC answer is non-empty and differs from
                            ' "999999999993", so that value is treated the same as no UPC. NOTSKU
                            ' is the exact complement, so every unit passes one of the pair.
                            If GetAnswerStringValue(oWindow, "Unit Type", qUNITTYPE_GROUPUPC) <> "" AndAlso GetAnswerStringValue(oWindow, "Unit Type", qUNITTYPE_GROUPUPC) <> "999999999993" Then Else Return False
                        Case "NOTSKU" 'Do not Apply to windows that have a SKU
                            If GetAnswerStringValue(oWindow, "Unit Type", qUNITTYPE_GROUPUPC) = "" OrElse GetAnswerStringValue(oWindow, "Unit Type", qUNITTYPE_GROUPUPC) = "999999999993" Then Else Return False

                        ' The patio glass codes choose which glass questions to read by series.
                        ' For any series other than 2Plus2 and Luma, one glass-type answer is
                        ' read. For those two, the code passes if either the exterior or the
                        ' interior panel answer contains the word. This is a substring test, so
                        ' "LOW-E" anywhere in the backend name counts.
                        Case "PATIO-LOWE"
                            'LOW-E and Non-LOW-E patio Doors are separately priced
                            'Gets separate bucket values depending on the Glass Type choice
                            If oWindow.SeriesName <> "2Plus2" AndAlso oWindow.SeriesName <> "Luma" Then
                                'single-pane patio door 
                                If GetAnswerBackendName(oWindow, qgGLASS, qGLASS_GLASSTYPE).Contains("LOW-E") Then
                                Else
                                    Return False
                                End If
                            Else
                                If GetAnswerBackendName(oWindow, qgGLASS, qGLASS_EXTERIORPANELGLASSTYPE).Contains("LOW-E") OrElse _
                                   GetAnswerBackendName(oWindow, qgGLASS, qGLASS_INTERIORPANELGLASSTYPE).Contains("LOW-E") Then
                                Else
                                    Return False
                                End If
                            End If
                        ' PATIO-IGLOO uses the same series split as PATIO-LOWE but looks for
                        ' "IGLOO" instead.
                        Case "PATIO-IGLOO"
                            If oWindow.SeriesName <> "2Plus2" AndAlso oWindow.SeriesName <> "Luma" Then
                                'single-pane patio door 
                                If GetAnswerBackendName(oWindow, qgGLASS, qGLASS_GLASSTYPE).Contains("IGLOO") Then
                                Else
                                    Return False
                                End If
                            Else
                                If GetAnswerBackendName(oWindow, qgGLASS, qGLASS_EXTERIORPANELGLASSTYPE).Contains("IGLOO") OrElse _
                                   GetAnswerBackendName(oWindow, qgGLASS, qGLASS_INTERIORPANELGLASSTYPE).Contains("IGLOO") Then
                                Else
                                    Return False
                                End If
                            End If
                        ' PATIO-CLEAR fails whenever "LOW-E" is found and passes otherwise,
                        ' without looking for "IGLOO". An IGLOO unit without LOW-E therefore
                        ' passes both PATIO-CLEAR and PATIO-IGLOO.
                        Case "PATIO-CLEAR"
                            'LOW-E and Non-LOW-E patio Doors are separately priced
                            'Gets separate bucket values depending on the Glass Type choice
                            If oWindow.SeriesName <> "2Plus2" AndAlso oWindow.SeriesName <> "Luma" Then
                                'single-pane patio door 
                                If GetAnswerBackendName(oWindow, qgGLASS, qGLASS_GLASSTYPE).Contains("LOW-E") Then
                                    Return False
                                End If
                            Else
                                If GetAnswerBackendName(oWindow, qgGLASS, qGLASS_EXTERIORPANELGLASSTYPE).Contains("LOW-E") OrElse _
                               GetAnswerBackendName(oWindow, qgGLASS, qGLASS_INTERIORPANELGLASSTYPE).Contains("LOW-E") Then
                                    Return False
                                End If
                            End If
                        ' For every product type except FrontDoor, QuadrentranceswingSD and
                        ' SidelineOutSwingSD, a negative Call Width or Call Height value rejects
                        ' the unit; zero or positive values pass. The three excluded types pass
                        ' NOCUSTOM without any dimension check.
                        Case "NOCUSTOM"
                            'Disqualifies a Custom size for any discount bucket. 
                            'This keeps discounting consistent with other maximum size restrictions.
                            If oWindow.ProductType <> ProductTypes.FrontDoor And _
                                   oWindow.ProductType <> ProductTypes.QuadrentranceswingSD And _
                                   oWindow.ProductType <> ProductTypes.SidelineOutSwingSD Then

                                If GetDimensionAnswerFloatValue(oWindow, "Call Width") < 0 Then Return False

                                If GetDimensionAnswerFloatValue(oWindow, "Call Height") < 0 Then Return False

                            End If

                        ' JAMBDEPTH matches exactly and has an empty body, so it always passes. It
                        ' does not catch "PATIO-JAMBDEPTH:..." codes, which are handled in Case
                        ' Else.
                        Case "JAMBDEPTH" 'BVE and Payless Door and WINDOWS ONLY
                            'Bucket pricing now only accessed when JambDepth choice isin roomname.
                            'Gets called after bucket value found. No bucket filter code needed.
                            'Keeps this in code in case we supported something like this.
                        Case "STEEL"
                            ' STEEL and FIBERGLASS compare the slab material answer's string
                            ' value, not its backend name, against an exact upper-case literal.
                            If GetAnswerStringValue(oWindow, "Unit Type", qSLABMATERIAL) = "STEEL" Then Else Return False
                        Case "HD-TOPLITE", "SD-TOPLITE" 'filters toplites for Porches and Double Entrance and below
                            ' Both toplite codes share one test and pass only when both parts are
                            ' True. And does not short-circuit, so IsDirectSetMulledAsToplite is
                            ' called even when the unit is not a FrontDoor.
                            If oWindow.ProductType = ProductTypes.FrontDoor And IsDirectSetMulledAsToplite(oWindow) Then Else Return False
                        Case "FIBERGLASS"
                            If GetAnswerStringValue(oWindow, "Unit Type", qSLABMATERIAL) = "FIBERGLASS" Then Else Return False
                        Case "HD-MAIN" 'filters main discount for Porches and Triple Entrance and Quad
                            ' HD-MAIN passes only for the six listed base types and rejects every
                            ' other type, including the swing, SD and sidelite variants.
                            If oWindow.ProductType <> ProductTypes.Door And _
                               oWindow.ProductType <> ProductTypes.DoubleEntrance And _
                               oWindow.ProductType <> ProductTypes.Window And _
                               oWindow.ProductType <> ProductTypes.Patio And _
                               oWindow.ProductType <> ProductTypes.TripleEntrance And _
                               oWindow.ProductType <> ProductTypes.Quadrentrance Then
                                Return False
                            End If
                            'SDLT
                        Case "SDLT-ANY"
                            ' SDLT-ANY accepts any SidelineDirectSet unit. The SDLT- codes after
                            ' it also require that type and then one exact backend name of the
                            ' "Direct Set Sidelite Options" answer.
                            If oWindow.ProductType = ProductTypes.SidelineDirectSet Then
                            Else
                                Return False
                            End If
                        Case "SDLT-PANEL"
                            If oWindow.ProductType = ProductTypes.SidelineDirectSet Then
                                If GetAnswerBackendName(oWindow, "Unit Type", "Direct Set Sidelite Options") = "STEEL SIDELITE" Then
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If

                        Case "SDLT-PVCFLT"
                            If oWindow.ProductType = ProductTypes.SidelineDirectSet Then
                                If GetAnswerBackendName(oWindow, "Unit Type", "Direct Set Sidelite Options") = "PVC DIRECT SET" Then
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Case "SDLT-FLT"
                            If oWindow.ProductType = ProductTypes.SidelineDirectSet Then
                                If GetAnswerBackendName(oWindow, "Unit Type", "Direct Set Sidelite Options") = "FULL LITE" Then
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Case "SDLT-K36"
                            If oWindow.ProductType = ProductTypes.SidelineDirectSet Then
                                ' K36 and K48 map to the "1/2 LITE" and "3/4 LITE" options, while
                                ' K53 and K64 compare against the bare strings "53" and "64".
                                If GetAnswerBackendName(oWindow, "Unit Type", "Direct Set Sidelite Options") = "1/2 LITE" Then
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Case "SDLT-K48"
                            If oWindow.ProductType = ProductTypes.SidelineDirectSet Then
                                If GetAnswerBackendName(oWindow, "Unit Type", "Direct Set Sidelite Options") = "3/4 LITE" Then
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Case "SDLT-K53"
                            If oWindow.ProductType = ProductTypes.SidelineDirectSet Then
                                If GetAnswerBackendName(oWindow, "Unit Type", "Direct Set Sidelite Options") = "53" Then
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Case "SDLT-K64"
                            If oWindow.ProductType = ProductTypes.SidelineDirectSet Then
                                If GetAnswerBackendName(oWindow, "Unit Type", "Direct Set Sidelite Options") = "64" Then
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        ' SD-DBL, SD-TRPL and SD-QUAD each accept only the swing variant of their
                        ' entrance type. DOUBLE, TRIPLE and QUAD above also accept the base type.
                        Case "SD-DBL"
                            If oWindow.ProductType = ProductTypes.DoubleEntranceswing Then
                            Else
                                Return False
                            End If
                        Case "SD-TRPL"
                            If oWindow.ProductType = ProductTypes.TripleEntranceswing Then
                            Else
                                Return False
                            End If
                        Case "SD-QUAD"
                            If Not oWindow.ProductType = ProductTypes.Quadrentranceswing Then Return False

                            'For the following case statements the Exact match to choice content is disabled 
                            'because the choice content pickvalue answer display name may or may not contain 
                            'the choice content value in the name. Thus this build in special code to do this check here rather 
                            'then relying on exact match to choice content against the pickvalue attribute.
                        Case Else
                            ' These tests run in order and the first matching branch wins. A code
                            ' containing "PROJECT" anywhere is handled as a project filter even if
                            ' it also starts with another prefix. A code that matches no branch
                            ' passes.
                            If btCode.ToUpper.Contains("PROJECT") Then
                                'May be a project 
                                If btCode.Contains(":") Then
                                    ' The text after the first colon must appear in the quote's
                                    ' project name, ignoring case, so "PROJECT:OAK" passes for a
                                    ' project named "Oakwood Homes". Only the second segment is
                                    ' used, so "PROJECT:A:B" tests "A". A PROJECT code with no
                                    ' colon always rejects.
                                    If Not LibraryObject.Quote.ProjectName.ToUpper.Contains(btCode.Split(":").GetValue(1).ToUpper) Then
                                        'it does not match so set false 
                                        Return False
                                    Else
                                        'if it matches when we are done we do not want to get false
                                        Continue For
                                    End If
                                Else
                                    Return False
                                End If
                            ElseIf btCode.ToUpper.Contains("PATIO-JAMBDEPTH") Then
                                'sliderjambwithdepth
                                'Will filter AWS and Reflections against Sliderjamb depth being applied to them
                                If btCode.Contains(":") Then
                                    ' The slider's overall jamb depth must equal the number after
                                    ' the colon exactly as a Single, so "PATIO-JAMBDEPTH:6.5"
                                    ' passes only for a depth of 6.5. A value CSng cannot convert
                                    ' throws, and the outer Catch turns that into False. A code
                                    ' without a colon rejects.
                                    Dim iJambDepth As Single = GetSliderOverallJambDepth(oWindow)
                                    If iJambDepth = CSng(btCode.Split(":").GetValue(1)) Then Continue For Else Return False
                                Else
                                    Return False
                                End If
                            ElseIf btCode.ToUpper.StartsWith("DSSS-") Then
                                'DoorSteel 
                                If (btCode.ToUpper = "DSSS-" & Replace(GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELSTEELSLAB), " ", "")) Then
                                    ' DSSS- and SSSS- codes pass when they equal the prefix plus
                                    ' the door or sidelite steel slab backend name with all spaces
                                    ' removed, so a backend name "AB 12" matches "DSSS-AB12". The
                                    ' backend name is not uppercased, so only upper-case names can
                                    ' match the uppercased code.
                                    Continue For
                                Else
                                    Return False
                                End If
                            ElseIf btCode.ToUpper.StartsWith("SSSS-") Then
                                'SliteSteel 
                                If (btCode.ToUpper = "SSSS-" & Replace(GetAnswerBackendName(oWindow, qgSIDELITEPANEL, qSIDELITESTEELSLAB), " ", "")) Then
                                    Continue For
                                Else
                                    Return False
                                End If
                            ElseIf btCode.ToUpper.StartsWith("DFSS-") Then
                                'DoorFiberglass 
                                If (btCode.ToUpper = "DFSS-" & Replace(GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELFIBERGLASSSLAB), " ", "") & "-" & Replace(GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELFIBERGLASSSLABTEXTURE), " ", "")) Then
                                    ' The fiberglass variants add the slab texture after a hyphen.
                                    ' A slab "AB 1" with texture "SMOOTH" must be written
                                    ' "DFSS-AB1-SMOOTH", or with SFSS- for the sidelite panel
                                    ' answers.
                                    Continue For
                                Else
                                    Return False
                                End If
                            ElseIf btCode.ToUpper.StartsWith("SFSS-") Then
                                'SliteFiberglass 
                                If (btCode.ToUpper = "SFSS-" & Replace(GetAnswerBackendName(oWindow, qgSIDELITEPANEL, qSIDELITEFIBERGLASSSLAB), " ", "") & "-" & Replace(GetAnswerBackendName(oWindow, qgSIDELITEPANEL, qSIDELITEFIBERGLASSSLABTEXTURE), " ", "")) Then
                                    Continue For
                                Else
                                    Return False
                                End If
                            ElseIf btCode.ToUpper.StartsWith("CH-") Then
                                ' CH- is checked only for the double, triple and quad swing types;
                                ' every other unit passes. After "CH-" is removed, the rest of the
                                ' code must appear in the current Call Height answer's display
                                ' name, so "CH-80" passes for a display name containing "80". No
                                ' current answer also passes.
                                If oWindow.ProductType = ProductTypes.DoubleEntranceswing Or oWindow.ProductType = ProductTypes.TripleEntranceswing Or oWindow.ProductType = ProductTypes.Quadrentranceswing Then

                                    Try
                                        Dim choiceContentChoiceData As Dimension = oWindow.Dimensions("Call Height")
                                        If choiceContentChoiceData.CurrentAnswer IsNot Nothing Then
                                            If choiceContentChoiceData.CurrentAnswer.DisplayName.Contains(btCode.Replace("CH-", "")) Then
                                            Else
                                                Return False
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' Any exception while reading the dimension or its answer
                                        ' rejects the unit here, before the outer Catch is
                                        ' involved.
                                        Return False
                                    End Try

                                End If

                            ElseIf btCode.ToUpper.StartsWith("CW-") Then
                                ' CW- mirrors CH- on the "Call Width" dimension, with the same
                                ' product-type gate and the same pass when no answer is set.
                                If oWindow.ProductType = ProductTypes.DoubleEntranceswing Or oWindow.ProductType = ProductTypes.TripleEntranceswing Or oWindow.ProductType = ProductTypes.Quadrentranceswing Then

                                    Try
                                        Dim choiceContentChoiceData As Dimension = oWindow.Dimensions("Call Width")
                                        If choiceContentChoiceData.CurrentAnswer IsNot Nothing Then
                                            If choiceContentChoiceData.CurrentAnswer.DisplayName.Contains(btCode.Replace("CW-", "")) Then
                                            Else
                                                Return False
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Return False
                                    End Try

                                End If

                            ElseIf btCode.ToUpper.StartsWith("DGC:") Then
                                ' DGC compares the text after the colon with GetHingeDoorGlassCode
                                ' exactly. The returned code is not uppercased, so it must already
                                ' be in upper case to match; "DGC:" with nothing after it matches
                                ' only an empty code.
                                Dim strRequestedDoorGlass As String = btCode.Split(":").GetValue(1).ToUpper
                                Dim strBucketFilterCode As String = GetHingeDoorGlassCode(oWindow)

                                If strRequestedDoorGlass = strBucketFilterCode Then
                                    Continue For
                                Else
                                    Return False
                                End If

                            ElseIf btCode.ToUpper.StartsWith("DGM:") Then
                                Dim strRequestedDoorGlassMfr As String = btCode.Split(":").GetValue(1).ToUpper
                                Dim eBucketDoorGlassMfr As DoorGlassManufacturer = GetHingeDoorGlassManufacturerEnum(oWindow)

                                ' Each manufacturer keyword maps to the DoorGlassManufacturer
                                ' values it allows. ALLLITES accepts eight manufacturers including
                                ' Standard, ALLDECLITES the same set without Standard, STDLITES
                                ' only Standard, and every other keyword one manufacturer. A
                                ' keyword that matches no case leaves the code passing.
                                Select Case strRequestedDoorGlassMfr.ToUpper
                                    Case "ALLLITES"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.Masonite, DoorGlassManufacturer.Novatech, DoorGlassManufacturer.ODL, DoorGlassManufacturer.Standard, DoorGlassManufacturer.Trimelite, DoorGlassManufacturer.VerreSelect, DoorGlassManufacturer.VitreArt, DoorGlassManufacturer.Fusion
                                                Continue For
                                            Case Else
                                                Return False
                                        End Select
                                    Case "ALLDECLITES"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.Masonite, DoorGlassManufacturer.Novatech, DoorGlassManufacturer.ODL, DoorGlassManufacturer.Trimelite, DoorGlassManufacturer.VerreSelect, DoorGlassManufacturer.VitreArt, DoorGlassManufacturer.Fusion
                                                Continue For

                                            Case Else
                                                Return False
                                        End Select
                                    Case "STDLITES"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.Standard
                                                Continue For
                                            Case Else
                                                Return False
                                        End Select

                                    Case "NOVATECH"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.Novatech
                                                Continue For
                                            Case Else
                                                Return False
                                        End Select

                                    Case "MASONITE"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.Masonite
                                                Continue For
                                            Case Else
                                                Return False
                                        End Select

                                    Case "ODL"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.ODL
                                                Continue For
                                            Case Else
                                                Return False
                                        End Select

                                    ' The keywords are matched as spelled, so "VERRESELEC" and
                                    ' "TRIMLITE" must be written exactly this way in the filter.
                                    Case "VERRESELEC"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.VerreSelect
                                                Continue For
                                            Case Else
                                                Return False
                                        End Select

                                    Case "VITREART"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.VitreArt
                                                Continue For
                                            Case Else
                                                Return False
                                        End Select

                                    Case "TRIMLITE"
                                        Select Case eBucketDoorGlassMfr
                                            Case DoorGlassManufacturer.Trimelite
                                                Continue For
                                            Case Else
                                                Return False
                                        End Select
                                    Case "FUSION"
                                        Select Case eBucketDoorGlassMfr
                                            ' FUSION passes by falling out of the Select rather
                                            ' than through Continue For; the effect is the same.
                                            Case DoorGlassManufacturer.Fusion
                                            Case Else
                                                Return False
                                        End Select
                                End Select 'switch on MFR

                            ElseIf btCode.ToUpper.StartsWith("DGO:") Then
                                Dim strRequestedDoorGlassOrientation As String = btCode.Split(":").GetValue(1).ToUpper

                            ElseIf btCode.ToUpper.StartsWith("DGS:") Then
                                ' DGS compares the hinge door glass size, uppercased with spaces
                                ' removed, against the requested size with trailing spaces
                                ' trimmed, so a size "22 x 64" matches "DGS:22X64". When
                                ' GetHingeDoorGlassSize returns an empty string the unit passes,
                                ' so units without door glass are not excluded by a size code.
                                Dim strRequestedDoorGlassSize As String = btCode.Split(":").GetValue(1).ToUpper
                                Dim strBucketDoorGlassSize As String = GetHingeDoorGlassSize(oWindow, False)
                                If strBucketDoorGlassSize <> "" Then
                                    If strBucketDoorGlassSize.ToUpper.Replace(" ", "") = strRequestedDoorGlassSize.TrimEnd(" ") Then
                                        'Same size OK!
                                    Else
                                        Return False
                                    End If
                                End If
                                'Door Glass Position doesn't apply, because for Trimelights it results in nothing
                            ElseIf btCode.ToUpper.Contains("PKVER") Then
                                ' PKVER passes when the data access PKVersion is at least the
                                ' number after the colon. Val reads the leading number, so
                                ' "PKVER:3" passes for version 3 and above, and text that gives 0
                                ' rejects before the comparison. A PKVER code without a colon
                                ' passes. Any failure reading the version rejects, for example a
                                ' unit with no ParentCommon.
                                If btCode.Contains(":") Then
                                    Dim sPKVerFilter As String = btCode.Split(":").GetValue(1).ToUpper
                                    If Val(sPKVerFilter) = 0 Then Return False 'Check to ensure that broken PKVER filters do not cause an error.
                                    Try
                                        If oWindow.ParentCommon.DataAccess.PKVersion >= Val(sPKVerFilter) Then Continue For Else Return False
                                    Catch ex As Exception
                                        Return False
                                    End Try
                                End If
                            End If
                    End Select 'switch Bucket Code
                End If 'filter test
            Next 'all bucket codes

            ' Reached only when no code returned False, including when filtering was skipped for
            ' transoms and ProductTypeID 1 units.
            Return True

        Catch ex As Exception

        End Try

        ' Reached only through the Catch above, so any exception during the checks rejects the
        ' bucket.
        Return False
    End Function

#End Region


End Class
