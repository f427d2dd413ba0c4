' Turns the answers stored in a window's question groups into codes and rating details. One
' function maps the product type, operating panel and screen answers to a short screen code.
' Another reads one attribute value from a database table. A third builds a "::"-separated glass
' lookup key from the glass panel answers. ShowAdditionnalGlassInfo combines that key with a
' standard code and rating data returned by helper methods, writes the parsed values into locked
' questions, hides rating questions left unset, and stores a glass code mask; the sidelite panel
' group serves five product types and the door panel group serves all others.
Imports WeltaRia

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic


    ''' <summary>
    ''' Returns a short screen code for sliders and bifold doors, and an empty string for any other
    ''' product type. Each answer read below stays an empty string when its question is absent, so
    ''' the tests on it simply fail. The "Screen" group itself is not checked, so this call needs
    ''' that group to exist.
    ''' </summary>
    Private Function GenerateSliderSmartCode_ScreenOperatingSide(ByVal ow As WeltaRia.Window) As String
        Dim Smartcode As String = ""
        Dim OperatingSide As String = ""
        Dim ScreenOption As String = ""
        Dim ScreenSide As String = ""
        Dim ScreenInstallation As String = ""

        ' With no operating panel answer, every "RIGHT" test below is false and the left-hand
        ' codes are chosen.
        If ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") IsNot Nothing Then
            OperatingSide = ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswerBackendName
        End If

        If ow.QuestionGroups("Screen").Questions("Screen Side") IsNot Nothing Then
            ScreenSide = ow.QuestionGroups("Screen").Questions("Screen Side").CurrentAnswerBackendName
        End If
        If ow.QuestionGroups("Screen").Questions("Screen Installation") IsNot Nothing Then
            ScreenInstallation = ow.QuestionGroups("Screen").Questions("Screen Installation").CurrentAnswerBackendName
        End If
        If ow.QuestionGroups("Screen").Questions("Screen Option") IsNot Nothing Then
            ScreenOption = ow.QuestionGroups("Screen").Questions("Screen Option").CurrentAnswerBackendName
        End If
        ' Product types without a case here fall through and return the initial empty string.
        Select Case ow.ProductType
            Case ProductTypes.SunroomSlider
                ' The tests uppercase the answer, so the matching ignores case, and "ONE " needs
                ' the trailing space. With one screen, a lowercase letter means loose installation
                ' and an uppercase letter means installed. Example: one screen, "Loose", operating
                ' side "Right ..." gives "r". Without one screen the code is "D" for right and "G"
                ' for left.
                If ScreenOption.ToUpper.Contains("ONE ") Then
                    'screen operating loose means the case is reversed.
                    If ScreenInstallation.ToUpper.Contains("LOOSE") Then
                        If OperatingSide.ToUpper.Contains("RIGHT") Then
                            Smartcode = "r"
                        Else
                            Smartcode = "l"
                        End If
                    Else
                        If OperatingSide.ToUpper.Contains("RIGHT") Then
                            Smartcode = "R"
                        Else
                            Smartcode = "L"
                        End If
                    End If
                Else
                    If OperatingSide.ToUpper.Contains("RIGHT") Then
                        Smartcode = "D"
                    Else
                        Smartcode = "G"
                    End If
                End If

            Case ProductTypes.VerticalSlider
                ' "-" is the fallback whenever no branch below assigns a code, for example a
                ' single-side panel whose screen option does not contain "ONE ".
                Smartcode = "-"
                ' Unlike the Contains tests elsewhere, these cases need the operating side answer
                ' to match exactly, including case.
                Select Case OperatingSide
                    Case "Left Operating Panel (Exterior View 3LITE)"
                        ' Single-side panels get a letter only with one screen: loose gives
                        ' "l"/"r", otherwise "g"/"d".
                        If ScreenOption.ToUpper.Contains("ONE ") Then
                            'screen operating loose means the case is reversed.
                            If ScreenInstallation.ToUpper.Contains("LOOSE") Then
                                Smartcode = "l"
                            Else
                                Smartcode = "g"
                            End If

                        End If

                    Case "Right Operating Panel (Exterior View 3LITE)"
                        If ScreenOption.ToUpper.Contains("ONE ") Then
                            'screen operating loose means the case is reversed.
                            If ScreenInstallation.ToUpper.Contains("LOOSE") Then
                                Smartcode = "r"
                            Else
                                Smartcode = "d"
                            End If

                        End If

                    ' Both panels operating: two screens gives "X". With one screen the letter
                    ' comes from Screen Side rather than the operating side, and it is uppercased
                    ' unless the screen is loose. Example: side "Right", installation "Installed"
                    ' gives "r", which becomes "R". If Screen Side contains neither word, the code
                    ' stays "-" and uppercasing leaves it unchanged.
                    Case "Left & Right Operating Panels"
                        If ScreenOption.ToUpper.Contains("TWO ") Then
                            Smartcode = "X"
                        ElseIf ScreenOption.ToUpper.Contains("ONE ") Then
                            If ScreenSide.ToUpper.Contains("LEFT") Then Smartcode = "l"
                            If ScreenSide.ToUpper.Contains("RIGHT") Then Smartcode = "r"
                            If ScreenInstallation.ToUpper.Contains("LOOSE") Then
                                'Nothing
                            Else
                                ' Uppercasing switches the side letter to the installed form used
                                ' by the sunroom branch above.
                                Smartcode = Smartcode.ToUpper
                            End If
                        End If
                    ' Center panels get "C" with one screen and "c" otherwise, followed by a side
                    ' suffix. Example: "Center Panel Operating Right" with no single-screen option
                    ' gives "c-R".
                    Case "Center Panel Operating Left", "Center Panel Operating Right"
                        If ScreenOption.ToUpper.Contains("ONE ") Then
                            Smartcode = "C"
                        Else
                            Smartcode = "c"
                        End If

                        Select Case OperatingSide
                            Case "Center Panel Operating Left"
                                Smartcode += "-L"
                            Case "Center Panel Operating Right"
                                Smartcode += "-R"
                        End Select
                End Select

            ' Bifold doors only tell two screens ("X") apart from anything else ("-").
            Case ProductTypes.BifoldPatioDoor
                If ScreenOption.ToUpper.Contains("TWO ") Then
                    Smartcode = "X"
                Else
                    Smartcode = "-"
                End If

        End Select

        Return Smartcode
    End Function

    ''' <summary>
    ''' Returns one AttrValue from the attributes table for the given group id. The digits in
    ''' Attributelookups choose which attr columns join the filter: "13" filters on attr1 and attr3
    ''' and never reads Attr2. Single quotes in the values are doubled before they are embedded in
    ''' the query text.
    ''' </summary>
    Private Function EncodeConfigurationAsSmartCode_LookupAttribute(ByVal tableid As Integer, ByVal Attr1 As String, ByVal Attr2 As String, ByVal Attr3 As String, Optional ByVal Attributelookups As String = "123") As String
        Dim ReturnInfo As String = ""
        Dim CommandString As String = ""
        CommandString = "Select AttrValue from attributes where Groupid = " & tableid.ToString

        ' The filters are added in the fixed order 1, 2, 3, whatever the order of the digits, so
        ' "31" builds the same query as "13".
        If Attributelookups.Contains("1") Then
            CommandString &= " and attr1 = '" & Attr1.Replace("'", "''") & "'"
        End If
        If Attributelookups.Contains("2") Then
            CommandString &= " and attr2 = '" & Attr2.Replace("'", "''") & "'"
        End If
        If Attributelookups.Contains("3") Then
            CommandString &= " and attr3 = '" & Attr3.Replace("'", "''") & "'"
        End If

        Try
            Dim AttributeTable As System.Data.DataTable = Nothing
            Dim SCCode As System.Data.DataRow
            ' FillAttributeDataset fills the table through its reference argument, and the table
            ' may stay Nothing, which is checked next.
            Call FillAttributeDataset(CommandString, AttributeTable)
            If Not AttributeTable Is Nothing Then
                ' Each row overwrites the result, so with several matching rows the last row's
                ' first column is returned. No rows, a null table or any exception leaves the
                ' empty string.
                For Each SCCode In AttributeTable.Rows
                    ReturnInfo = SCCode.Item(0).ToString
                Next
            End If

        Catch ex As Exception

        End Try
        Return ReturnInfo
    End Function


    ''' <summary>
    ''' Builds a key shaped "Family::GlassType::Size::Caming::Energetic" from the glass panel
    ''' answers, or returns "" when the family question is absent or its answer is not one of the
    ''' listed families. Example: door panel family "Specialty Complete Line Glass", caming "N/A"
    ''' gives "Specialty Glass::&lt;type&gt;::&lt;size&gt;::::&lt;energetic&gt;". Size, caming and
    ''' energetic always add their "::", even when empty, but the glass type segment is added only
    ''' when its question exists.
    ''' </summary>
    Private Function GenerateGlassLookupCode(ByVal oW As WeltaRia.Window) As String
        Dim LookupCode As String = ""
        Dim GlassFamily As String
        Dim GlassCode As String = ""
        Dim GlassDescription As String = ""
        Dim SlabSurveyCode As String = ""
        Try
            Dim catalogString As String = ""
            Dim IsValid As Boolean = True
            Dim GlassTypeQuestion As String = ""
            Dim isSidelite As Boolean = False
            Dim glassQG As WeltaRia.QuestionGroup
            ' These five product types read the sidelite panel group; every other type reads the
            ' door panel group.
            If oW.ProductTypeID = ProductTypes.BayWindow Or oW.ProductTypeID = ProductTypes.BowWindow Or oW.ProductTypeID = ProductTypes.EntranceSystem Or oW.ProductTypeID = ProductTypes.GlassBlock Or oW.ProductTypeID = ProductTypes.PanelSets Then
                glassQG = oW.QuestionGroups(qgSIDELITEPANEL)
                isSidelite = True
            Else
                glassQG = oW.QuestionGroups(qgDOORPANEL)
            End If

            If isSidelite Then
                ' A missing panel group gives an empty key rather than an exception.
                If glassQG Is Nothing Then Return ""

                If glassQG.Questions(qSIDELITEGLASSFAMILY) IsNot Nothing Then
                    GlassFamily = ""
                    GlassFamily = glassQG.Questions(qSIDELITEGLASSFAMILY).CurrentAnswer.BackendName
                    ' In the sidelite branch, each quick ship family and its complete line family
                    ' share one key prefix. The door panel branch below gives most quick ship
                    ' families their own " Quick Ship" prefix.
                    Select Case GlassFamily
                        Case "Novatech Complete Line Glass", "Novatech Quick Ship Glass"
                            GlassTypeQuestion = qSIDELITEGLASSNOVATECH
                            LookupCode = "Novatech Glass"
                        Case "Specialty Complete Line Glass", "Specialty Quick Ship Glass"
                            GlassTypeQuestion = qSIDELITEGLASSSPECIALTY
                            LookupCode = "Specialty Glass"
                        Case "Verre Complete Line Select", "Verre Quick Ship Select"
                            GlassTypeQuestion = qSIDELITEGLASSVERRESELECT
                            LookupCode = "Verre Select"
                        Case "Trimlite Complete Line Glass", "Trimlite Quick Ship Glass"
                            GlassTypeQuestion = qSIDELITEGLASSTRIMLITE
                            LookupCode = "Trimlite Glass"
                        Case "ODL Complete Line Glass"
                            GlassTypeQuestion = qSIDELITEGLASSODL
                            LookupCode = "ODL Glass"
                        Case "Vitre-Art Complete Line Glass", "Vitre-Art Quick Ship Glass"
                            GlassTypeQuestion = qSIDELITEGLASSVITREART
                            LookupCode = "Vitre-Art Glass"
                        Case Else
                            IsValid = False
                            LookupCode = ""

                    End Select
                    If IsValid Then
                        If GlassTypeQuestion <> "" Then
                            If glassQG.Questions.Item(GlassTypeQuestion) IsNot Nothing Then
                                ' The glass type segment uses CurrentAnswer.ToString, while the
                                ' other segments use BackendName, so its text depends on how the
                                ' answer type converts to a string.
                                LookupCode &= "::" & glassQG.Questions.Item(GlassTypeQuestion).CurrentAnswer.ToString
                            End If
                        End If

                        ' Both the inner and outer tests check the same question, so a missing
                        ' size question gives an empty segment either way.
                        If glassQG.Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                            If glassQG.Questions.Item(qSIDELITEGLASSSIZE) IsNot Nothing Then
                                LookupCode &= "::" & glassQG.Questions.Item(qSIDELITEGLASSSIZE).CurrentAnswer.BackendName
                            Else
                                LookupCode &= "::"
                            End If
                        Else
                            LookupCode &= "::"
                        End If

                        If glassQG.Questions(qSIDELITEGLASSCAMING) IsNot Nothing Then
                            ' A caming answer of "N/A" gives the same empty segment as a missing
                            ' caming question, so the key keeps its segment count.
                            If glassQG.Questions.Item(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                                LookupCode &= "::"
                            Else
                                LookupCode &= "::" & glassQG.Questions.Item(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName
                            End If

                        Else
                            LookupCode &= "::"
                        End If
                        ' The sidelite energetic question is looked up by its literal name, not by
                        ' a shared question constant.
                        If glassQG.Questions.Item("Sidelite Energetic Glass") IsNot Nothing Then

                            LookupCode &= "::" & glassQG.Questions.Item("Sidelite Energetic Glass").CurrentAnswer.BackendName

                        Else
                            LookupCode &= "::"
                        End If
                    End If

                End If
            Else
                If glassQG Is Nothing Then Return ""

                If glassQG.Questions(qDOORPANELGLASSFAMILY) IsNot Nothing Then
                    GlassFamily = ""
                    GlassFamily = glassQG.Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName
                    ' Door panel families map to separate quick ship prefixes, except the last
                    ' pair, where both options map to the same prefix.
                    Select Case GlassFamily

                        Case "Novatech Quick Ship Glass"
                            GlassTypeQuestion = qDOORPANELGLASSNOVATECH
                            LookupCode = "Novatech Glass Quick Ship"

                        Case "Novatech Complete Line Glass"
                            GlassTypeQuestion = qDOORPANELGLASSNOVATECH
                            LookupCode = "Novatech Glass"

                        Case "Specialty Quick Ship Glass"
                            GlassTypeQuestion = qDOORPANELGLASSSPECIALTY
                            LookupCode = "Specialty Glass Quick Ship"

                        Case "Specialty Complete Line Glass"
                            GlassTypeQuestion = qDOORPANELGLASSSPECIALTY
                            LookupCode = "Specialty Glass"

                        Case "Verre Quick Ship Select"
                            GlassTypeQuestion = qDOORPANELGLASSVERRESELECT
                            LookupCode = "Verre Select Quick Ship"

                        Case "Verre Complete Line Select"
                            GlassTypeQuestion = qDOORPANELGLASSVERRESELECT
                            LookupCode = "Verre Select"
                        Case "Trimlite Complete Line Glass"
                            GlassTypeQuestion = qDOORPANELGLASSTRIMLITE
                            LookupCode = "Trimlite Glass"
                        Case "Trimlite Quick Ship Glass"
                            GlassTypeQuestion = qDOORPANELGLASSTRIMLITE
                            LookupCode = "Trimlite Glass Quick Ship"
                        Case "ODL Complete Line Glass"
                            GlassTypeQuestion = qDOORPANELGLASSODL
                            LookupCode = "ODL Glass"
                        Case "Vitre-Art Quick Ship Glass"
                            GlassTypeQuestion = qDOORPANELGLASSVITREART
                            LookupCode = "Vitre-Art Glass"
                        Case "Vitre-Art Complete Line Glass"
                            GlassTypeQuestion = qDOORPANELGLASSVITREART
                            LookupCode = "Vitre-Art Glass"
                        Case Else
                            IsValid = False
                            LookupCode = ""
                    End Select
                    ' Segment assembly from here on follows the same rules as the sidelite branch,
                    ' using the door panel question names.
                    If IsValid Then
                        If GlassTypeQuestion <> "" Then
                            If glassQG.Questions.Item(GlassTypeQuestion) IsNot Nothing Then
                                LookupCode &= "::" & glassQG.Questions.Item(GlassTypeQuestion).CurrentAnswer.ToString
                            End If
                        End If

                        If glassQG.Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                            If glassQG.Questions.Item(qDOORPANELGLASSSIZE) IsNot Nothing Then
                                LookupCode &= "::" & glassQG.Questions.Item(qDOORPANELGLASSSIZE).CurrentAnswer.BackendName
                            Else
                                LookupCode &= "::"
                            End If
                        Else
                            LookupCode &= "::"
                        End If

                        If glassQG.Questions(qDOORPANELGLASSCAMING) IsNot Nothing Then
                            If glassQG.Questions.Item(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName = "N/A" Then
                                LookupCode &= "::"
                            Else
                                LookupCode &= "::" & glassQG.Questions.Item(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName
                            End If

                        Else
                            LookupCode &= "::"
                        End If
                        If glassQG.Questions.Item("Energetic Glass") IsNot Nothing Then

                            LookupCode &= "::" & glassQG.Questions.Item("Energetic Glass").CurrentAnswer.BackendName

                        Else
                            LookupCode &= "::"
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception, such as a question with no current answer, discards the partly built
            ' key and returns "".
            LookupCode = ""
        End Try
        Return LookupCode
    End Function

    ''' <summary>
    ''' Fills the glass rating questions of the sidelite or door panel group and writes a glass code
    ''' mask into that group's glass code question. Rating details come from
    ''' getGlassEnergyStarDetails. The standard key is tried first, then the glass lookup key, then
    ''' a default slab lookup; rating questions that get no value are hidden.
    ''' </summary>
    Private Sub ShowAdditionnalGlassInfo(ByRef ow As WeltaRia.Window)

        Dim OrderNo As Integer = 0

        Dim hasSidelite As Boolean = False
        'The Glass code field of either the sidelite or the door panel
        Dim GlassCodeQuestion As String = ""
        'The name of the group that contains the glass questions
        Dim glassQG As String = ""
        Dim glassFamilyQuestion As String = ""
        Dim catalogQG As QuestionGroup
        If ow.ProductTypeID = ProductTypes.BayWindow Or ow.ProductTypeID = ProductTypes.BowWindow Or ow.ProductTypeID = ProductTypes.EntranceSystem Or ow.ProductTypeID = ProductTypes.GlassBlock Or ow.ProductTypeID = ProductTypes.PanelSets Then
            'Sidelite
            catalogQG = ow.QuestionGroups(qgSIDELITEPANEL)
            GlassCodeQuestion = qSIDELITEGLASS_CODE
            glassQG = qgSIDELITEPANEL
            glassFamilyQuestion = qSIDELITEGLASSFAMILY
            hasSidelite = True
        Else
            catalogQG = ow.QuestionGroups(qgDOORPANEL)
            GlassCodeQuestion = qDOORPANELGLASS_CODE
            glassQG = qgDOORPANEL
            glassFamilyQuestion = qDOORPANELGLASSFAMILY

        End If

        ' The mask defaults to "NO GLASS" and is written into the glass code question at the end
        ' on every path, including the cleanup paths.
        Dim GlassDetailMask As String = "NO GLASS"
        Dim glassinfofields As String = ""

        ' Ratings are shown only when there is no executive panel, the unit is not a transom and a
        ' rating is available; otherwise the existing details are cleared. catalogQG.BackendName
        ' is read here, so the panel group must exist for this call.
        If Not HasExecutivePanel(ow, catalogQG.BackendName, hasSidelite) And Not IsTransom(ow) And IsEnergyStarRatingAvailable(ow) Then

            OrderNo = GetMaxOrderFromQuestionGroup(catalogQG)

            Dim mySmartCode As String = ""
            Dim mySmartCodeGlassKey As String
            ' The lookup key built from the family answers; it may be empty.
            mySmartCode = GenerateGlassLookupCode(ow)
            ' Without a slab manufacturer nothing is looked up, and the details are cleared at the
            ' matching Else.
            If GetSlabManufacturer(catalogQG, hasSidelite, IsFiberglassSlab(ow)) <> "" Then
                Dim GlassEnergyCS As String = ""
                ' A non-empty standard key takes precedence over the lookup key from here on.
                mySmartCodeGlassKey = GenerateStandardCodeForEnergyStar2(ow, hasSidelite)

                ' Before any code is resolved, the mask is the lookup key when there is one;
                ' otherwise it comes from Generate_STD_Glass_Code.
                If mySmartCode <> "" Then
                    GlassDetailMask = mySmartCode
                Else
                    GlassDetailMask = Generate_STD_Glass_Code(ow)
                End If


                ' Replacing the key makes the prefix tests below, and the equality test that marks
                ' the standard line, run against the standard key.
                If mySmartCodeGlassKey <> "" Then
                    mySmartCode = mySmartCodeGlassKey
                End If

                If mySmartCode <> "" Then
                    Dim GlassCode As String = ""

                    ' With no standard key, GetGlassCode resolves the lookup key to a glass code.
                    ' That code also replaces the mask, so the stored mask is the resolved code
                    ' rather than the "::" key.
                    If mySmartCodeGlassKey = "" Then
                        GlassCode = GetGlassCode(mySmartCode)
                        GlassDetailMask = GlassCode

                    Else
                        GlassCode = mySmartCodeGlassKey
                    End If
                    If GlassCode <> "" Then
                        Dim GLassLine As String = ""
                        ' The glass line comes from the key's uppercased prefix. When several
                        ' tests match, the later one wins, and equality with the standard key
                        ' overrides all of them with "STANDARD".
                        If mySmartCode.ToUpper.StartsWith("NOVA") Then GLassLine = "Novatech"
                        If mySmartCode.ToUpper.StartsWith("VERRE") Then
                            ' For this line the code is cut before its last hyphen before the
                            ' lookup, for example "AB-12-3" becomes "AB-12"; a code without a
                            ' hyphen is left unchanged.
                            If GlassCode.Contains("-") Then GlassCode = Left(GlassCode, GlassCode.LastIndexOf("-"))
                            GLassLine = "Verre Select"
                        End If

                        If mySmartCode.ToUpper.StartsWith("SPECIA") Then GLassLine = "Specialty"
                        If mySmartCode.ToUpper.StartsWith("TRIML") Then GLassLine = "Trimlite"
                        If mySmartCode.ToUpper.StartsWith("VITRE") Then GLassLine = "Vitre-Art"
                        If mySmartCode.ToUpper.StartsWith("ODL") Then GLassLine = "ODL"
                        If mySmartCode = mySmartCodeGlassKey Then GLassLine = "STANDARD" 'Standard code
                        Dim Slabmanufacturer As String = GetSlabManufacturer(catalogQG, hasSidelite, IsFiberglassSlab(ow))
                        Dim AlternateSlabMfg As String = ""
                        ' The alternate manufacturer swaps one of the two manufacturer tokens for
                        ' the other; when neither token is present it stays "". The test ignores
                        ' case but Replace does not.
                        If Slabmanufacturer.ToUpper.Contains("NOVATECH") Then
                            AlternateSlabMfg = Slabmanufacturer.Replace("NOVATECH", "MASONITE")
                        ElseIf Slabmanufacturer.ToUpper.Contains("MASONITE") Then
                            AlternateSlabMfg = Slabmanufacturer.Replace("MASONITE", "NOVATECH")
                        End If

                        GlassEnergyCS = getGlassEnergyStarDetails(GlassCode, GLassLine, Slabmanufacturer)
                        ' The second lookup runs only when the first returned nothing, using the
                        ' swapped manufacturer name.
                        If GlassEnergyCS = "" Then 'Try with alternate Slab code
                            GlassEnergyCS = getGlassEnergyStarDetails(GlassCode, GLassLine, AlternateSlabMfg)
                        End If

                    Else
                        ' A key that resolves to no glass code clears the details here. Because
                        ' the key is not empty, the default slab lookup below is skipped and the
                        ' later "|" test clears them again.
                        GlassDetailCleanUP(catalogQG)
                    End If
                End If

                'For Slab Only slab case. No Glass Installed.

                If GlassEnergyCS = "" And mySmartCode = "" Then
                    ' The default slab lookup runs only when neither key produced a code or rating
                    ' data, which is the case of a slab with no glass.
                    Dim SlabMfg As String
                    Dim MaskForDefaultSlab As String
                    'SlabMFg will determine default SmartCode
                    SlabMfg = GetSlabManufacturer(catalogQG, hasSidelite, IsFiberglassSlab(ow)).ToUpper
                    ' ":SIDELITE" is removed so the manufacturer can be compared bare, then added
                    ' back to the mask for sidelites. Example: "ABC:SIDELITE" gives SlabMfg "ABC"
                    ' and mask "ABC:SIDELITE".
                    SlabMfg = SlabMfg.Replace(":SIDELITE", "")
                    If SlabMfg <> "" Then
                        MaskForDefaultSlab = ""
                        MaskForDefaultSlab = SlabMfg
                        ' Only this manufacturer value gets a ":FLUSH" or ":EMBOS" suffix, chosen
                        ' by whether the slab type contains "FLUSH".
                        If SlabMfg = "MASONITE" Then
                            If GetSlabType(catalogQG, hasSidelite, IsFiberglassSlab(ow)).ToUpper.Contains("FLUSH") Then
                                MaskForDefaultSlab &= ":FLUSH"
                            Else
                                MaskForDefaultSlab &= ":EMBOS"
                            End If
                        End If
                        If hasSidelite Then
                            MaskForDefaultSlab &= ":SIDELITE"
                        End If
                        ' For the default lookup the code is "default", the manufacturer takes the
                        ' glass line argument and the mask takes the manufacturer argument.
                        GlassEnergyCS = getGlassEnergyStarDetails("default", SlabMfg, MaskForDefaultSlab)
                    End If

                End If


                ' Rating data is read as "NAME=value" fields joined by "|", for example
                ' "UI=0.28|UM=1,59|ZN=2". A result without any "|", even one valid field, is
                ' treated as no data, and the details are cleared.
                If GlassEnergyCS.Contains("|") Then
                    Dim Fields() As String = GlassEnergyCS.Split("|"c)
                    Dim prefix As String = ""
                    ' The prefix selects the sidelite variants of the rating question names.
                    If hasSidelite Then prefix = "Sidelite "
                    For i = 0 To Fields.Length - 1
                        Dim AttrName As String = ""
                        Dim AttrValue As String = ""
                        ' A field without "=" leaves AttrName empty, so it falls into Case Else
                        ' and is ignored. Only the first "=" splits a field, so the value may
                        ' itself contain "=".
                        If Fields(i).Contains("=") Then
                            Dim splitpoint As Integer = Fields(i).IndexOf("=")
                            AttrName = Fields(i).Substring(0, splitpoint)
                            AttrValue = Fields(i).Substring(splitpoint + 1)

                        End If
                        Select Case AttrName.ToUpper
                            Case "UI"
                                If catalogQG.Questions(prefix & "U value imperial") IsNot Nothing Then
                                    catalogQG.Questions(prefix & "U value imperial").Visible = True
                                    ' Commas become dots and the value is parsed with the
                                    ' invariant culture, so "1,59" and "1.59" both give 1.59. A
                                    ' non-numeric value makes Single.Parse throw, and nothing in
                                    ' this method catches it.
                                    catalogQG.Questions(prefix & "U value imperial").CurrentFloatValue = Single.Parse(AttrValue.Replace(",", "."), Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture)
                                    catalogQG.Questions(prefix & "U value imperial").Locked = True
                                    ' Each question that is set adds its bracketed name, such as
                                    ' ",[U value imperial]", so the second pass can tell which
                                    ' rating questions received a value in this call.
                                    glassinfofields &= ",[" & prefix & "U value imperial]"
                                End If
                            Case "UM"
                                If catalogQG.Questions(prefix & "U value metric") IsNot Nothing Then
                                    catalogQG.Questions(prefix & "U value metric").Visible = True

                                    catalogQG.Questions(prefix & "U value metric").CurrentFloatValue = Single.Parse(AttrValue.Replace(",", "."), Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture)
                                    catalogQG.Questions(prefix & "U value metric").Locked = True
                                    glassinfofields &= ",[" & prefix & "U value metric]"
                                End If
                            Case "ZN"
                                If catalogQG.Questions(prefix & "Zone") IsNot Nothing Then
                                    catalogQG.Questions(prefix & "Zone").Visible = True
                                    catalogQG.Questions(prefix & "Zone").CurrentStringValue = AttrValue
                                    catalogQG.Questions(prefix & "Zone").Locked = True
                                    glassinfofields &= ",[" & prefix & "Zone]"
                                End If
                            Case "SKU"
                                If catalogQG.Questions(prefix & "Model NRCAN") IsNot Nothing Then
                                    catalogQG.Questions(prefix & "Model NRCAN").Visible = True
                                    catalogQG.Questions(prefix & "Model NRCAN").CurrentStringValue = AttrValue
                                    catalogQG.Questions(prefix & "Model NRCAN").Locked = True
                                    glassinfofields &= ",[" & prefix & "Model NRCAN]"
                                End If
                            Case "VT"
                                If catalogQG.Questions(prefix & "Visible Transmittance") IsNot Nothing Then
                                    catalogQG.Questions(prefix & "Visible Transmittance").Visible = True
                                    catalogQG.Questions(prefix & "Visible Transmittance").CurrentFloatValue = Single.Parse(AttrValue.Replace(",", "."), Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture)
                                    catalogQG.Questions(prefix & "Visible Transmittance").Locked = True
                                    glassinfofields &= ",[" & prefix & "Visible Transmittance]"
                                End If
                            Case "SHGC"
                                If catalogQG.Questions(prefix & "Solar Heat Gain Coefficient") IsNot Nothing Then
                                    catalogQG.Questions(prefix & "Solar Heat Gain Coefficient").Visible = True
                                    catalogQG.Questions(prefix & "Solar Heat Gain Coefficient").CurrentFloatValue = Single.Parse(AttrValue.Replace(",", "."), Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture)
                                    catalogQG.Questions(prefix & "Solar Heat Gain Coefficient").Locked = True
                                    glassinfofields &= ",[" & prefix & "Solar Heat Gain Coefficient]"
                                End If
                            Case Else

                        End Select
                    Next
                    ' Every rating question, door or sidelite, whose bracketed backend name was
                    ' not collected above is hidden. Questions from an earlier call therefore do
                    ' not stay visible next to new data.
                    For i = catalogQG.Questions.Count - 1 To 0 Step -1
                        Select Case catalogQG.Questions(i).BackendName
                            Case "U value metric", "U value imperial", "Solar Heat Gain Coefficient", "Visible Transmittance"
                                If glassinfofields.Contains("[" & catalogQG.Questions(i).BackendName & "]") Then
                                    'Do Nothing
                                Else
                                    catalogQG.Questions(i).Visible = False
                                End If
                            Case "Zone", "Model NRCAN", "Sidelite Model NRCAN", "Sidelite Zone"
                                If glassinfofields.Contains("[" & catalogQG.Questions(i).BackendName & "]") Then
                                    'Do Nothing
                                Else
                                    catalogQG.Questions(i).Visible = False
                                End If
                            Case "Sidelite U value metric", "Sidelite U value imperial", "Sidelite Solar Heat Gain Coefficient", "Sidelite Visible Transmittance"
                                If glassinfofields.Contains("[" & catalogQG.Questions(i).BackendName & "]") Then
                                    'Do Nothing
                                Else
                                    catalogQG.Questions(i).Visible = False
                                End If
                            Case Else
                        End Select

                    Next
                Else
                    GlassDetailCleanUP(catalogQG)
                End If
            Else
                GlassDetailCleanUP(catalogQG)

            End If

        Else
            'Clean up Existing info
            GlassDetailCleanUP(catalogQG)

        End If

        ' This final step runs on every path, so the glass code question always ends up holding a
        ' mask when it exists.
        If catalogQG IsNot Nothing Then
            If catalogQG.Questions(GlassCodeQuestion) IsNot Nothing Then

                ' An empty mask, for example an empty result from GetGlassCode, is stored as "NO
                ' GLASS".
                If GlassDetailMask = "" Then GlassDetailMask = "NO GLASS"

                ' A family answer containing "STANDARD" means a "NO GLASS" mask is replaced with
                ' the standard glass code from Generate_STD_Glass_Code.
                Dim tmpSlabDesc As String = CSSharedFunctions.GetAnswerBackendName(ow, glassQG,
                                            glassFamilyQuestion)
                Dim CodeUsesDefaultSlabDesc As Boolean = False
                If tmpSlabDesc.Contains("STANDARD") Then
                    CodeUsesDefaultSlabDesc = True
                End If

                If GlassDetailMask = "NO GLASS" And CodeUsesDefaultSlabDesc Then
                    GlassDetailMask = Generate_STD_Glass_Code(ow)
                End If

                ' The mask is locked after it is written, like the rating values set above.
                catalogQG.Questions(GlassCodeQuestion).CurrentStringValue = GlassDetailMask
                catalogQG.Questions(GlassCodeQuestion).Locked = True

            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns a fixed standard glass code only when the family answer contains "STANDARD", the
    ''' size is "22 x 36" or "22 x 48", and the glazing method is "Clear Vent" or "Low E/Argon
    ''' Vent". Any other combination returns "", including "Clear Vent" with "22 x 48". A missing
    ''' size question leaves GlassSize empty, so no code matches.
    ''' </summary>
    Private Function GenerateStandardCodeForEnergyStar(ByVal oW As WeltaRia.Window, ByVal isSidelite As Boolean) As String
        Dim StdGlassCode As String = ""
        Dim glassQG As String = ""
        Dim GlassFamilyQName As String = ""
        Dim GlassSizeQName As String = ""
        Dim GlazingMethodQName As String = ""
        Dim GlazingTypeQName As String = ""

        Dim bIsStandardCode As Boolean
        Dim GlassSize As String = ""
        Dim GlazingType As String = ""

        If isSidelite Then
            glassQG = qgSIDELITEPANEL
        Else
            glassQG = qgDOORPANEL
        End If

        If isSidelite Then
            GlassFamilyQName = qSIDELITEGLASSFAMILY
            GlassSizeQName = qSIDELITEGLASSSIZE
            GlazingMethodQName = "Sidelite Standard Glazing Method"
            GlazingTypeQName = "Sidelite Standard Glazing Type"
        Else
            GlassFamilyQName = qDOORPANELGLASSFAMILY
            GlassSizeQName = qDOORPANELGLASSSIZE
            GlazingMethodQName = "Standard Glazing Method"
            GlazingTypeQName = "Standard Glazing Type"
        End If

        bIsStandardCode = True

        If oW.QuestionGroups(glassQG) IsNot Nothing Then
            If oW.QuestionGroups(glassQG).Questions(GlassFamilyQName) IsNot Nothing Then
                If oW.QuestionGroups(glassQG).Questions(GlassFamilyQName).CurrentAnswer IsNot Nothing Then
                    ' The family test uppercases the answer, so "Standard" and "STANDARD" both
                    ' count.
                    If Not oW.QuestionGroups(glassQG).Questions(GlassFamilyQName).CurrentAnswer.BackendName.ToUpper.Contains("STANDARD") Then
                        bIsStandardCode = False
                    End If
                    If bIsStandardCode Then
                        If oW.QuestionGroups(glassQG).Questions(GlassSizeQName) IsNot Nothing Then
                            ' The size must match one of the two strings exactly, including the
                            ' spaces around "x".
                            If oW.QuestionGroups(glassQG).Questions(GlassSizeQName).CurrentAnswerBackendName = "22 x 48" Or
                                oW.QuestionGroups(glassQG).Questions(GlassSizeQName).CurrentAnswerBackendName = "22 x 36" Then
                                GlassSize = oW.QuestionGroups(glassQG).Questions(GlassSizeQName).CurrentAnswerBackendName

                            Else
                                bIsStandardCode = False
                            End If

                        End If
                    End If
                    If bIsStandardCode Then
                        If oW.QuestionGroups(glassQG).Questions(GlazingMethodQName) IsNot Nothing Then
                            ' The outer test limits the method to two answers; the inner Select
                            ' pairs each method with a size to pick the code.
                            If oW.QuestionGroups(glassQG).Questions(GlazingMethodQName).CurrentAnswerBackendName = "Clear Vent" Or
                                oW.QuestionGroups(glassQG).Questions(GlazingMethodQName).CurrentAnswerBackendName = "Low E/Argon Vent" Then
                                Select Case oW.QuestionGroups(glassQG).Questions(GlazingMethodQName).CurrentAnswerBackendName
                                    Case "Clear Vent"
                                        Select Case GlassSize
                                            Case "22 x 36"
                                                StdGlassCode = "02-079-050-015"
                                        End Select
                                    Case "Low E/Argon Vent"
                                        Select Case GlassSize
                                            Case "22 x 36"
                                                StdGlassCode = "02-079-050-005"
                                            Case "22 x 48"
                                                StdGlassCode = "03-079-057-006"
                                        End Select
                                End Select
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return StdGlassCode

    End Function

End Class
