' Builds product code strings for door configurations from the answers stored on a
' WeltaRia.Window. EncodeConfigurationAsSmartCode appends code segments in a fixed order: a
' branding prefix, size, colors, model, assembly, glass, grilles, material, and then screen or
' operating-side letters. The unit type answer and SeriesID decide which segments apply, and most
' segments are translated through EncodeConfigurationAsSmartCode_LookupAttribute against numbered
' attribute groups. For complete doors, a query of client preference rows can also append a "
' -Special" marker. EncodeHingeConfigurationAsSmartCode assembles a separate header-and-slab code
' from helper encoders and writes it into the locked internal product SKU question.
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Variables And Properties"

#End Region

#Region "Subs"
    ''' <summary>
    ''' Returns the code for the window's current answers. Every step sits inside one Try with an
    ''' empty Catch, so an exception at any point stops building and the method returns whatever
    ''' prefix had been concatenated up to that point.
    ''' </summary>
    Private Function EncodeConfigurationAsSmartCode(ByVal ow As WeltaRia.Window) As String

        ' Starts empty so that each branch below can simply append to it; it is the only value
        ' returned.
        Dim sSmartCode As String = ""
        Dim sDrpDwnbackendname As String
        Dim sOpPanelBackendName As String
        Dim sOpPanelBackendNames As String
        Dim sLockTypeBackendname As String
        Dim sGlassType As String
        Dim sAssemblybackendname As String
        Dim sQuestion As String
        Dim sScreenInstallation As String
        Dim sScreenOption As String
        Dim sminisillbackendname As String
        Dim sSliderPnlSetBotBackendname As String
        Dim sSliderPnlSetTopBackendname As String
        Dim sScreenSide As String
        ' Set only by the preference-row scan in the complete-door branch; when True it adds the "
        ' -Special" suffix.
        Dim bFlagAsSpecial As Boolean
        Dim sGlazingType As String
        Dim sColor As String
        Dim sCompleteDoor As String
        Dim sBaseJambDepth As String
        Dim sLuma As String
        Dim sShippedSeparately As String
        Dim sScreenOp As String
        Dim sInteriorColor As String
        Dim sExteriorColor As String
        Dim sScreenCode As String = ""
        Dim sIntegrationID As String = ""
        Dim sGroup As String = ""
        Dim sNotseries As String
        ' Receives the rows of attribute group 527 from FillAttributeDataset during the
        ' special-flag check.
        Dim db As System.Data.DataTable
        Dim sSQL As String
        Dim myRow As System.Data.DataRow


        Try

            ' The first segment comes from attribute group 449, keyed on the series ID and the
            ' product branding answer. Every later segment is appended after it, unless one of the
            ' overrides below replaces the whole string.
            sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(449, ow.SeriesID.ToString, GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE__PRODUCT_BRANDING), "", "12")

            ' For clients whose integration ID is R1478 or R1618, the code so far is replaced
            ' rather than extended: series 5 or 21 give "S" and series 19 or 24 give "B". Other
            ' series keep the 449 lookup result.
            If Not ow.ParentCommon Is Nothing Then
                Dim str_client As String = ""
                str_client = GetClientIntegrationID(ow.ParentCommon).ToUpper()
                Select Case str_client
                    Case "R1478", "R1618"
                        If ow.SeriesID = 5 Or ow.SeriesID = 21 Then
                            sSmartCode = "S"
                        ElseIf ow.SeriesID = 19 Or ow.SeriesID = 24 Then
                            sSmartCode = "B"
                        End If
                End Select
            End If

            'Door Model
            If ow.SeriesID = 4 Or ow.SeriesID = 21 Then

                ' For series 4 and 21, a cambered top, a round top, or any model containing STYL
                ' replaces the whole code with "D". This discards the 449 prefix or the client
                ' override. For example, series 21 for client R1618 first becomes "S" and then
                ' becomes "D" for a round-top model.
                Select Case GetAnswerBackendName(ow, "Garden", "Door Model")
                    Case "CAMBERED TOP"
                        sSmartCode = "D"
                    Case "ROUND TOP"
                        sSmartCode = "D"
                End Select
                If GetAnswerBackendName(ow, "Garden", "Door Model").ToUpper.Contains("STYL") Then
                    sSmartCode = "D"
                End If
            End If
            ' The size segment is appended for every unit type, before the type-specific segments.
            sSmartCode = sSmartCode & GenerateSliderSizeSmartCode(ow)

            'Complete Door
            If GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE).ToUpper.Contains("COMPLETE") Then


                ' Complete-door branch. The series ID picks one of three encodings: a
                ' lookup-driven layout, a two-letter color layout for series 1 and 18, or nothing
                ' extra.
                Select Case ow.SeriesID
                    Case 2, 4, 5, 6, 19, 21, 22, 23, 24
                        ' Base color goes through attribute group 488 with a single key.
                        sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(488, GetAnswerBackendName(ow, "Base Color", "Base Color"), "", "", "1")

                        ' Series 19 and 24 encode the exterior aluminum color through group 506 in
                        ' the slot where the other series encode the door model through group 489.
                        If ow.SeriesID = 19 Or ow.SeriesID = 24 Then
                            sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(506, GetAnswerBackendName(ow, "Base Color", qBASECOLOR__EXTERIOR_ALUMINUM_BASE_COLOR), "", "", "1")
                        Else
                            sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(489, GetAnswerBackendName(ow, "Garden", "Door Model"), "", "", "1")
                        End If

                        ' Assembly (group 490) and then base jamb depth (group 491) follow the
                        ' color and model segments, in that order.
                        sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(490, GetAnswerBackendName(ow, qgUNITTYPE, "Assembly"), "", "", "1")
                        sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(491, GetAnswerBackendName(ow, qgFRAME, qFRAME__BASE_JAMB_DEPTH), "", "", "1")

                        ' A glazing method containing TRIPLE writes a literal "T" and skips the
                        ' glass type lookup in group 492 entirely.
                        If GetAnswerBackendName(ow, qgGLASS, "Glazing Method").ToUpper.Contains("TRIPLE") Then
                            sSmartCode = sSmartCode & "T"
                        Else
                            sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(492, GetAnswerBackendName(ow, qgGLASS, "Glass Type"), "", "", "1")
                        End If

                        ' The grilles segment sits between the glass and the frame material
                        ' segments.
                        sSmartCode = sSmartCode & GenerateSliderSizeSmartCode_Grills(ow)
                        ' Frame material (group 494) is keyed on both the interior frame material
                        ' and the brickmould or nail fin answer.
                        sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(494, GetAnswerBackendName(ow, qgFRAME, qFRAME__INTERIOR_FRAME_MATERIAL), GetAnswerBackendName(ow, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN), "", "12")

                        ' A single-panel InView puts "ASIDELITE-" in front of everything built so
                        ' far and gets no screen or operating-side segment. All other product
                        ' types append that segment instead.
                        If ow.ProductType = ProductTypes.InView_Single_Panel Then
                            sSmartCode = "ASIDELITE-" & sSmartCode
                        Else
                            sSmartCode = sSmartCode & GenerateSliderSmartCode_ScreenOperatingSide(ow)
                        End If

                        Select Case ow.ProductType
                            Case ProductTypes.InSwing_French_Door

                                sOpPanelBackendNames = ""
                                ' If the question is absent, the variable stays "" and no
                                ' panel-layout suffix is added. Both sides of each Case are
                                ' uppercased, so the match ignores case. For example, "Left
                                ' Operating Panel (Exterior View 3LITE)" adds "-XOO", and either
                                ' center-panel answer adds "-OXO".
                                If Not ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") Is Nothing Then
                                    sOpPanelBackendNames = ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswerBackendName
                                End If
                                Select Case sOpPanelBackendNames.ToUpper
                                    Case "Left Operating Panel (Exterior View 3LITE)".ToUpper
                                        sSmartCode = sSmartCode & "-XOO"

                                    Case "Right Operating Panel (Exterior View 3LITE)".ToUpper
                                        sSmartCode = sSmartCode & "-OOX"

                                    Case "Left & Right Operating Panels".ToUpper
                                        sSmartCode = sSmartCode & "-XOX"

                                    Case "Center Panel Operating Left".ToUpper, "Center Panel Operating Right".ToUpper
                                        sSmartCode = sSmartCode & "-OXO"

                                End Select

                        End Select

                        sLockTypeBackendname = GetAnswerBackendName(ow, qgHARDWARE, "Lock Type")
                        ' The lock type comparison ignores case; a Lift & Slide handle adds "-LS".
                        If sLockTypeBackendname.ToUpper = "Lift & Slide Handle".ToUpper Then
                            sSmartCode = sSmartCode & "-LS"
                        End If

                        'Adding Low-e Glass audit rule 
                        If GetAnswerBackendName(ow, qgGLASS, "Glass Type").ToUpper.Contains("LOWE-PLUS") Then
                            ' A glass type containing LOWE-PLUS adds "-Di89" for series 2, 19, 23
                            ' and 24, and "-i89" for the other series in this branch.
                            Select Case ow.SeriesID
                                Case 2, 19, 23, 24
                                    sSmartCode = sSmartCode & "-Di89"
                                Case Else
                                    sSmartCode = sSmartCode & "-i89"

                            End Select
                        End If
                        'Low -366/Di89 
                        If GetAnswerBackendName(ow, qgGLASS, "Glass Type").ToUpper.Contains("PRIME LOWE") Then
                            ' This check is independent of the LOWE-PLUS check. A glass type
                            ' containing PRIME LOWE appends "-366/Di89", and a name containing
                            ' both strings gets both suffixes.
                            Select Case ow.SeriesID

                                Case 2, 19, 23, 24

                                    sSmartCode = sSmartCode & "-366/Di89"
                                Case Else
                                    sSmartCode = sSmartCode & "-366/Di89"

                            End Select
                        End If

                    ' Series 1 and 18 encode colors as a two-character pair: the first character
                    ' for the exterior and the second for the interior, each W, B, K, A or "-".
                    Case 1, 18
                        sInteriorColor = GetAnswerBackendName(ow, "Base Color", qBASECOLOR__INTERIOR_ALUMINUM_BASE_COLOR)
                        sExteriorColor = GetAnswerBackendName(ow, "Base Color", qBASECOLOR__EXTERIOR_ALUMINUM_BASE_COLOR)
                        sCompleteDoor = GetAnswerBackendName(ow, qgFRAME, qFRAME__COMPLETE_DOOR)
                        sScreenCode = ""
                        ' A complete-door answer containing HALF (matched case-sensitively) forces
                        ' the exterior character to "-" whatever the exterior color is.
                        If sCompleteDoor.Contains("HALF") Then
                            sScreenCode = sScreenCode & "-"
                        ElseIf sExteriorColor.ToUpper.Contains("WHITE") Then
                            sScreenCode = sScreenCode & "W"
                        ElseIf sExteriorColor.ToUpper.Contains("BROWN") Then
                            sScreenCode = sScreenCode & "B"
                        ElseIf sExteriorColor.ToUpper.Contains("BLACK") Then
                            sScreenCode = sScreenCode & "K"
                        ElseIf sExteriorColor.ToUpper.Contains("ANODIZED") Then
                            sScreenCode = sScreenCode & "A"

                        Else
                            sScreenCode = sScreenCode & "-"

                        End If
                        If sInteriorColor.ToUpper.Contains("WHITE") Then
                            sScreenCode = sScreenCode & "W"
                        ElseIf sInteriorColor.ToUpper.Contains("BROWN") Then
                            sScreenCode = sScreenCode & "B"
                        ElseIf sInteriorColor.ToUpper.Contains("BLACK") Then
                            sScreenCode = sScreenCode & "K"
                        ElseIf sInteriorColor.ToUpper.Contains("ANODIZED") Then
                            sScreenCode = sScreenCode & "A"

                        Else
                            sScreenCode = sScreenCode & "-"

                        End If
                        ' The Replace chain runs left to right, so order matters. BROWN over BLACK
                        ' gives "BK", which becomes "BN". BLACK over BLACK gives "KK", which
                        ' becomes "BK" only because the "BK" rule already ran. WHITE with no
                        ' interior color gives "W-", which becomes "WH". A half door with a white
                        ' interior gives "-W", which becomes "WH". "KB" and "--" pass through
                        ' unchanged.
                        sSmartCode = sSmartCode & sScreenCode.Replace("BK", "BN").Replace("WW", "WH").Replace("BB", "BR").Replace("KK", "BK").Replace("AA", "AN").Replace("W-", "WH").Replace("B-", "BR").Replace("K-", "BK").Replace("A-", "AN").Replace("-W", "WH").Replace("-B", "BR").Replace("-K", "BK").Replace("-A", "AN")

                        ' The default glazing character comes from group 485, keyed on the
                        ' exterior and interior panel glass types; an empty result becomes "-".
                        sGlazingType = EncodeConfigurationAsSmartCode_LookupAttribute(485, GetAnswerBackendName(ow, qgGLASS, "Exterior Panel Glass Type"), GetAnswerBackendName(ow, qgGLASS, "Interior Panel Glass Type"), "", "12")
                        If sGlazingType = "" Then
                            sGlazingType = "-"
                        End If

                        sGlassType = GetAnswerBackendName(ow, qgGLASS, "Glazing Method")
                        ' Each glazing method adds a two-character exterior/interior pair. The
                        ' single-set methods also recompute the glazing character from group 492
                        ' using only the panel that exists, and turn a "-" result into "2". A
                        ' method matching no Case adds no pair and keeps the group 485 character.
                        Select Case sGlassType

                            Case "Thermo Exterior Single Interior".ToUpper
                                sSmartCode = sSmartCode & "TS"

                            Case "Thermo Exterior & Interior".ToUpper
                                sSmartCode = sSmartCode & "TT"

                            Case "Single Exterior & Interior".ToUpper
                                sSmartCode = sSmartCode & "SS"

                            Case "Exterior Set Only, Single".ToUpper
                                sSmartCode = sSmartCode & "S-"
                                sGlazingType = EncodeConfigurationAsSmartCode_LookupAttribute(492, GetAnswerBackendName(ow, qgGLASS, "Exterior Panel Glass Type"), "", "", "1")
                                If sGlazingType = "-" Then sGlazingType = "2"

                            Case "Exterior Set Only, Thermo".ToUpper
                                sSmartCode = sSmartCode & "T-"
                                sGlazingType = EncodeConfigurationAsSmartCode_LookupAttribute(492, GetAnswerBackendName(ow, qgGLASS, "Exterior Panel Glass Type"), "", "", "1")
                                If sGlazingType = "-" Then sGlazingType = "2"


                            Case "Interior Set Only, Thermo".ToUpper
                                sSmartCode = sSmartCode & "-T"
                                sGlazingType = EncodeConfigurationAsSmartCode_LookupAttribute(492, GetAnswerBackendName(ow, qgGLASS, "Interior Panel Glass Type"), "", "", "1")
                                If sGlazingType = "-" Then sGlazingType = "2"

                            Case "Interior Set Only, Single".ToUpper
                                sSmartCode = sSmartCode & "-S"

                                sGlazingType = EncodeConfigurationAsSmartCode_LookupAttribute(492, GetAnswerBackendName(ow, qgGLASS, "Interior Panel Glass Type"), "", "", "1")
                                If sGlazingType = "-" Then sGlazingType = "2"

                        End Select


                        ' Guarantees that the glazing slot is never empty. For example, if a
                        ' single-set lookup in group 492 returns "", this turns it into "-".
                        If sGlazingType = "" Then
                            sGlazingType = "-"
                        End If

                        sSmartCode = sSmartCode & sGlazingType

                        'Grils
                        sSmartCode = sSmartCode & GenerateSliderSizeSmartCode_Grills(ow)

                        ' The frame material segment (group 530) is keyed on the exterior frame
                        ' material and the assembly, and is appended as returned, even if empty.
                        sSliderPnlSetTopBackendname = EncodeConfigurationAsSmartCode_LookupAttribute(530, GetAnswerBackendName(ow, qgFRAME, qFRAME__EXTERIOR_FRAME_MATERIAL), GetAnswerBackendName(ow, qgUNITTYPE, "Assembly"), "", "12")
                        sSmartCode = sSmartCode & sSliderPnlSetTopBackendname

                        sScreenOption = ""
                        sScreenInstallation = ""
                        ' Screen answers default to "" when the question is absent. Installation
                        ' and option are uppercased here; the side is uppercased only when
                        ' compared.
                        If Not ow.QuestionGroups("Screen").Questions("Screen Installation") Is Nothing Then
                            sScreenInstallation = ow.QuestionGroups("Screen").Questions("Screen Installation").CurrentAnswerBackendName.ToUpper
                        End If
                        If Not ow.QuestionGroups("Screen").Questions("Screen Option") Is Nothing Then
                            sScreenOption = ow.QuestionGroups("Screen").Questions("Screen Option").CurrentAnswerBackendName.ToUpper
                        End If

                        sAssemblybackendname = ""
                        sAssemblybackendname = GetAnswerBackendName(ow, qgUNITTYPE, "Assembly")

                        sScreenSide = ""
                        If Not ow.QuestionGroups("Screen").Questions("Screen Side") Is Nothing Then
                            sScreenSide = ow.QuestionGroups("Screen").Questions("Screen Side").CurrentAnswerBackendName
                        End If
                        sShippedSeparately = ""
                        ' The shipped-separately answer is read only when internal options are
                        ' enabled and the question is visible. Otherwise it stays "" and the
                        ' normal screen rules below decide the letter.
                        If IsInternalOptionsEnabled(ow) Then

                            If (Not ow.QuestionGroups("Screen").Questions("Screen Shipped Separately") Is Nothing) AndAlso ow.QuestionGroups("Screen").Questions("Screen Shipped Separately").Visible = True Then
                                sShippedSeparately = ow.QuestionGroups("Screen").Questions("Screen Shipped Separately").CurrentAnswerBackendName.ToUpper
                            End If

                        End If

                        ' Any shipped-separately answer other than "Use Defined Assembly Method"
                        ' adds a lowercase "l" or "r" from the screen side. A side containing
                        ' neither word adds nothing.
                        If sShippedSeparately <> "" And sShippedSeparately <> "Use Defined Assembly Method".ToUpper Then

                            If sScreenSide.ToUpper.Contains("LEFT") = True Then
                                sSmartCode = sSmartCode & "l"
                            ElseIf sScreenSide.ToUpper.Contains("RIGHT") = True Then
                                sSmartCode = sSmartCode & "r"
                            End If
                        ElseIf sScreenOption = "NONE" Or sScreenOption = "NO SCREEN" Then
                            ' With no screen, the Luma panel setup decides the letter: only RIGHT
                            ' gives "D". Blank, LEFT or any other answer gives "G".
                            sLuma = ""
                            If (Not ow.QuestionGroups("Screen").Questions("Luma Panel Setup") Is Nothing) AndAlso ow.QuestionGroups("Screen").Questions("Luma Panel Setup").Visible = True Then
                                sLuma = ow.QuestionGroups("Screen").Questions("Luma Panel Setup").CurrentAnswerBackendName.ToUpper
                            End If
                            If sLuma = "" Then
                                sSmartCode = sSmartCode & "G"
                            ElseIf sLuma = "LEFT" Then
                                sSmartCode = sSmartCode & "G"
                            ElseIf sLuma = "RIGHT" Then
                                sSmartCode = sSmartCode & "D"
                            Else
                                sSmartCode = sSmartCode & "G"
                            End If
                        Else

                            ' Screen option rules are checked in order. An option containing TWO
                            ' gives "X". A loose installation gives a lowercase side letter.
                            ' Anything else gives an uppercase "L" or "R".
                            If sScreenOption.Contains("TWO") Then
                                sSmartCode = sSmartCode & "X"
                            ElseIf sScreenInstallation.Contains("LOOSE") Then

                                If sScreenSide.ToUpper.Contains("LEFT") = True Then
                                    sSmartCode = sSmartCode & "l"
                                ElseIf sScreenSide.ToUpper.Contains("RIGHT") = True Then
                                    sSmartCode = sSmartCode & "r"
                                End If
                            Else
                                If sScreenSide.ToUpper.Contains("LEFT") = True Then
                                    sSmartCode = sSmartCode & "L"
                                ElseIf sScreenSide.ToUpper.Contains("RIGHT") = True Then
                                    sSmartCode = sSmartCode & "R"
                                End If
                            End If


                        End If

                        'Adding Low-e Glass audit rule 
                        If GetAnswerBackendName(ow, qgGLASS, "Exterior Panel Glass Type").ToUpper.Contains("LOWE-PLUS") Then
                            ' For series 1 and 18 only the exterior panel glass is checked, and
                            ' LOWE-PLUS always adds "-i89" regardless of series.
                            sSmartCode = sSmartCode & "-i89"
                        End If

                    ' These series add nothing beyond the prefix and size. Series not listed in
                    ' any Case also add nothing, because the Select has no Case Else.
                    Case 3, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 20

                        'Do nothing

                End Select


                ' This inner Try keeps a failure in the preference check from discarding the code:
                ' the exception is swallowed and processing moves on to the call-height step.
                Try

                    Dim sIntegration As String = ""
                    Dim sClientgroup As String = ""
                    If Not ow.ParentCommon Is Nothing Then
                        If Not ow.ParentCommon.clientInfo Is Nothing Then
                            If Not ow.ParentCommon.clientInfo.IntegrationID Is Nothing Then
                                sIntegration = ow.ParentCommon.clientInfo.IntegrationID.ToUpper
                            End If
                            ' The client group is fetched only when clientInfo exists. Without it,
                            ' only the X:ANY rows are queried.
                            sClientgroup = CSSharedFunctions.GetClientGroup(ow)

                        End If

                    End If
                    Dim strIncludeExcludeScreen As String = ""
                    ' Rows are filtered by attr3 depending on the series: series 21–23 exclude
                    ' '1', series 24 excludes '1' and '2', and every other series excludes '2'.
                    Select Case ow.SeriesID
                        Case 21, 22, 23
                            strIncludeExcludeScreen = " and not attr3 in ('1') "
                        Case 24
                            strIncludeExcludeScreen = " and not attr3 in ('1','2') "
                        Case Else
                            strIncludeExcludeScreen = " and not attr3 in ('2') "

                    End Select
                    ' The attr1 IN list always holds 'X:ANY' and adds client and group entries
                    ' when they are known. For example, integration R1478 with no group gives
                    ' "attr1 in ('X:ANY','C:R1478')". Single quotes are doubled before being
                    ' placed in the SQL literal.
                    sSQL = "Select AttrValue, Attr2 from attributes where Groupid = 527 and attr1 in ('X:ANY'"


                    If sIntegration <> "" Then
                        sSQL = sSQL & ",'C:" & sIntegration.Replace("'", "''") & "'"
                    End If

                    If sClientgroup <> "" Then
                        sSQL = sSQL & ",'G:" & sClientgroup.Replace("'", "''") & "'"
                    End If
                    sSQL = sSQL & ")" & strIncludeExcludeScreen

                    db = Nothing
                    ' db is passed so that FillAttributeDataset can set it. If it stays Nothing,
                    ' the row loop is skipped.
                    FillAttributeDataset(sSQL, db)
                    bFlagAsSpecial = False
                    If Not db Is Nothing Then
                        ' Column 1 is an optional preference filter. A row with a blank filter
                        ' always applies, and a row with a filter applies only when
                        ' ValidateWindowForPreferences accepts the window. The first applicable
                        ' row whose column 0 value is not the selected answer marks the code
                        ' special and stops the scan.
                        For Each myRow In db.Rows
                            If myRow.Item(1).ToString.Replace(" ", "") <> "" Then
                                If ValidateWindowForPreferences(ow, myRow.Item(1).ToString, "") Then
                                    If Not EncodeConfigurationAsSmartCode_IsCorrectValueSelected(ow, myRow.Item(0).ToString) Then
                                        bFlagAsSpecial = True
                                        Exit For
                                    End If

                                End If
                            ElseIf Not EncodeConfigurationAsSmartCode_IsCorrectValueSelected(ow, myRow.Item(0).ToString) Then
                                bFlagAsSpecial = True
                                Exit For
                            End If

                        Next myRow
                    End If

                    db.Dispose()
                    db = Nothing

                    If bFlagAsSpecial = True Then
                        ' The suffix starts with a space, so it reads " -Special" after the last
                        ' segment.
                        sSmartCode = sSmartCode & " -Special"
                    End If

                Catch ex As Exception

                End Try

            ElseIf GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE).ToUpper() = "Frame Only".ToUpper() Then
                ' Frame-only units reuse the color and model segments, insert a literal "FR", and
                ' then encode jamb width (not base jamb depth) through group 491. They get no
                ' glass, grille or operating-panel segments.
                Select Case ow.SeriesID
                    Case 2, 4, 5, 6, 19, 21, 22, 23, 24

                        sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(488, GetAnswerBackendName(ow, "Base Color", "Base Color"), "", "", "1")

                        If ow.SeriesID = 19 Or ow.SeriesID = 24 Then
                            sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(506, GetAnswerBackendName(ow, "Base Color", qBASECOLOR__EXTERIOR_ALUMINUM_BASE_COLOR), "", "", "1")

                        Else
                            sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(489, GetAnswerBackendName(ow, "Garden", "Door Model"), "", "", "1")
                        End If

                        sSmartCode = sSmartCode & "FR"
                        sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(490, GetAnswerBackendName(ow, qgUNITTYPE, "Assembly"), "", "", "1")
                        sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(491, GetAnswerBackendName(ow, qgFRAME, qFRAME__JAMB_WIDTH), "", "", "1")
                        sSmartCode = sSmartCode & EncodeConfigurationAsSmartCode_LookupAttribute(494, GetAnswerBackendName(ow, qgFRAME, qFRAME__INTERIOR_FRAME_MATERIAL), GetAnswerBackendName(ow, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN), "", "12")

                        sSmartCode = sSmartCode & GenerateSliderSmartCode_ScreenOperatingSide(ow)

                    Case 1, 18

                        ' Colors are uppercased here before the same two-character color encoding
                        ' and Replace chain used for complete doors.
                        sInteriorColor = GetAnswerBackendName(ow, "Base Color", qBASECOLOR__INTERIOR_ALUMINUM_BASE_COLOR).ToUpper
                        sExteriorColor = GetAnswerBackendName(ow, "Base Color", qBASECOLOR__EXTERIOR_ALUMINUM_BASE_COLOR).ToUpper
                        sCompleteDoor = GetAnswerBackendName(ow, qgFRAME, qFRAME__COMPLETE_DOOR)
                        sScreenCode = ""
                        If sCompleteDoor.Contains("HALF") Then
                            sScreenCode = sScreenCode & "-"
                        ElseIf sExteriorColor.ToUpper.Contains("WHITE") Then
                            sScreenCode = sScreenCode & "W"
                        ElseIf sExteriorColor.ToUpper.Contains("BROWN") Then
                            sScreenCode = sScreenCode & "B"
                        ElseIf sExteriorColor.ToUpper.Contains("BLACK") Then
                            sScreenCode = sScreenCode & "K"
                        ElseIf sExteriorColor.ToUpper.Contains("ANODIZED") Then
                            sScreenCode = sScreenCode & "A"

                        Else
                            sScreenCode = sScreenCode & "-"

                        End If
                        If sInteriorColor.ToUpper.Contains("WHITE") Then
                            sScreenCode = sScreenCode & "W"
                        ElseIf sInteriorColor.ToUpper.Contains("BROWN") Then
                            sScreenCode = sScreenCode & "B"
                        ElseIf sInteriorColor.ToUpper.Contains("BLACK") Then
                            sScreenCode = sScreenCode & "K"
                        ElseIf sInteriorColor.ToUpper.Contains("ANODIZED") Then
                            sScreenCode = sScreenCode & "A"

                        Else
                            sScreenCode = sScreenCode & "-"

                        End If
                        sSmartCode = sSmartCode & sScreenCode.Replace("BK", "BN").Replace("WW", "WH").Replace("BB", "BR").Replace("KK", "BK").Replace("AA", "AN").Replace("W-", "WH").Replace("B-", "BR").Replace("K-", "BK").Replace("A-", "AN").Replace("-W", "WH").Replace("-B", "BR").Replace("-K", "BK").Replace("-A", "AN")

                        sSmartCode = sSmartCode & "FR"

                        sSliderPnlSetBotBackendname = ""

                        ' Panel sets map to "XX", "X-" or "-X". Any other answer adds nothing
                        ' between "FR" and the frame material segment.
                        sSliderPnlSetBotBackendname = GetAnswerBackendName(ow, qgUNITTYPE, "Slider Panel Sets").ToUpper


                        Select Case sSliderPnlSetBotBackendname
                            Case "Exterior and Interior".ToUpper
                                sSmartCode = sSmartCode & "XX"

                            Case "Exterior Only".ToUpper
                                sSmartCode = sSmartCode & "X-"

                            Case "Interior Only".ToUpper
                                sSmartCode = sSmartCode & "-X"

                        End Select
                        sSliderPnlSetTopBackendname = EncodeConfigurationAsSmartCode_LookupAttribute(530, GetAnswerBackendName(ow, qgFRAME, qFRAME__EXTERIOR_FRAME_MATERIAL), GetAnswerBackendName(ow, qgUNITTYPE, "Assembly"), "", "12")
                        sSmartCode = sSmartCode & sSliderPnlSetTopBackendname
                        sScreenSide = ""
                        If Not ow.QuestionGroups("Screen").Questions("Screen Side") Is Nothing Then
                            sScreenSide = ow.QuestionGroups("Screen").Questions("Screen Side").CurrentAnswerBackendName
                        End If
                        ' Frame-only units always get an uppercase side letter. The
                        ' shipped-separately, Luma and loose-installation rules do not apply here.
                        If sScreenSide.ToUpper.Contains("LEFT") = True Then
                            sSmartCode = sSmartCode & "L"
                        ElseIf sScreenSide.ToUpper.Contains("RIGHT") = True Then
                            sSmartCode = sSmartCode & "R"
                        End If

                End Select

            Else
                ' Any other unit type gets a single segment from group 531, keyed on the unit type
                ' answer. The variable only holds that lookup result here.
                sInteriorColor = EncodeConfigurationAsSmartCode_LookupAttribute(531, GetAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE), "", "", "1")
                sSmartCode = sSmartCode & sInteriorColor

            End If


            ' Runs after every unit-type branch, including frame-only. For series 21–24, a call
            ' height of exactly 81.5 adds "-81.5" and exactly 81 adds "-23"; any other value adds
            ' nothing.
            Select Case ow.SeriesID

                Case 21, 22, 23, 24
                    'Call Height
                    If ow.Dimensions("Call Height") Is Nothing = False Then
                        ' The dimension and its answer are both checked for Nothing before Value
                        ' is read.
                        If ow.Dimensions("Call Height").CurrentAnswer Is Nothing = False Then
                            If ow.Dimensions("Call Height").Value = 81.5 Then
                                sSmartCode = sSmartCode & "-81.5"
                            End If
                            If ow.Dimensions("Call Height").Value = 81 Then
                                sSmartCode = sSmartCode & "-23"
                            End If
                        End If
                    End If

            End Select
        Catch ex As Exception

        End Try


        ' Reached on success and after any swallowed exception, so callers may receive a partly
        ' built code.
        Return sSmartCode

    End Function

    ''' <summary>
    ''' ConfigMode is ByVal, so the overrides below affect only the helper calls made in this Sub.
    ''' The finished code is delivered by writing it into a question rather than by returning it.
    ''' </summary>
    Private Sub EncodeHingeConfigurationAsSmartCode(ByVal ow As WeltaRia.Window, Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full)
        Dim sWindowSlab As String = ""
        Dim sGlass As String
        Dim sHeader As String = ""
        Dim oQ As WeltaRia.Question

        sHeader = ""
        ' Checks run in order, and the first match wins. Economy doors get "HE10" with no
        ' windowset definition and Economy mode. Other commodity doors outside the ON and QC stock
        ' programs get "HP". The ON or QC programs get "HC" and SKU mode. Everything else gets
        ' "HS".
        If (isEconomyDoor(ow)) Then
            sHeader = "HE10"
            ConfigMode = HingeConfigurationEncodingMode.Economy
        ElseIf (isCommodityDoor(ow) And CSSharedFunctions.isCommodityStockProgram(ow, "ON") = False And CSSharedFunctions.isCommodityStockProgram(ow, "QC") = False) Then
            sHeader = "HP"
            sHeader = sHeader & EncodeHingeConfigurationAsSmartCodeWindowsetDefinition(ow)
        ElseIf CSSharedFunctions.isCommodityStockProgram(ow, "ON") Then
            sHeader = "HC"
            sHeader = sHeader & EncodeHingeConfigurationAsSmartCodeWindowsetDefinition(ow)
            ConfigMode = HingeConfigurationEncodingMode.SKU
        ElseIf CSSharedFunctions.isCommodityStockProgram(ow, "QC") Then
            sHeader = "HC"
            sHeader = sHeader & EncodeHingeConfigurationAsSmartCodeWindowsetDefinition(ow)
            ConfigMode = HingeConfigurationEncodingMode.SKU
        Else
            sHeader = "HS"
            sHeader = sHeader & EncodeHingeConfigurationAsSmartCodeWindowsetDefinition(ow)
        End If

        ' Frame and hardware segments are appended to the header using the possibly overridden
        ' mode.
        sHeader = sHeader & EncodeHingeConfigurationAsSmartCodeDoorFrame(ow, ConfigMode)
        sHeader = sHeader & EncodeHingeConfigurationAsSmartCodeDoorHardware(ow, ConfigMode)

        ' The slab layout is "[dimensions]", then the unit type, then "|S:" and the slab. For
        ' example, dimensions "a", unit type "b", slab "c" and no glass produce "[a]b|S:c".
        sWindowSlab = sWindowSlab & "[" & EncodeHingeConfigurationAsSmartCodeDoorDimensions(ow, ConfigMode) & "]"
        sWindowSlab = sWindowSlab & EncodeHingeConfigurationAsSmartCodeWindowUnitType(ow, ConfigMode) & "|"

        sWindowSlab = sWindowSlab & "S:" & EncodeHingeConfigurationAsSmartCodeWindowSlab(ow, ConfigMode)

        sGlass = EncodeHingeConfigurationAsSmartCodeWindowGlass(ow, ConfigMode)
        ' The "|G:" section is appended only when the glass encoder returns a non-empty string.
        If sGlass.Length > 0 Then
            sWindowSlab = sWindowSlab & "|G:" & sGlass
        End If

        ' The question is locked before its value is set. If the internal SKU question does not
        ' exist, the built code is silently dropped.
        oQ = GetQuestion(ow, qgUNITTYPE, qUNITTYPE__INTERNAL_PRODUCT_SKU)
        If oQ Is Nothing = False Then
            oQ.Locked = True
            oQ.CurrentStringValue = sHeader & sWindowSlab
        End If
    End Sub

    Private Function EncodeHingeConfigurationAsSmartCodeFlagAsSpecial(ByVal ow As WeltaRia.Window) As Boolean


    End Function


#End Region
End Class
