' Builds glass order codes for door and sidelite panels from the answers stored on a window
' configuration. Generate_STD_Glass_Code handles only glass families whose backend name contains
' STANDARD. It picks door-panel or sidelite question names by product type, then either emits a
' fixed vent, blind or half-moon code or assembles size, glazing type, strength and energy
' letters, followed by a grille section for double sealed units.
' EncodeConfigurationAsSmartCodeDoorlite runs only for series 20: it repeats that standard path
' for door-panel questions, builds a panel-letter code for other families, and appends moulding
' and paint suffixes in both cases. Both functions read answers through CSSharedFunctions, map
' values through EncodeConfigurationAsSmartCode_LookupAttribute, and return an empty string when
' an exception is raised.
Imports WeltaRia
Imports System.Drawing


Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic


#Region "Question To Question Logic methods"


    ''' <summary>
    ''' Returns "" unless the glass family answer contains STANDARD; otherwise the result starts as
    ''' "H" and is extended or replaced by the steps below. Any exception inside the Try discards
    ''' the partial work and yields "".
    ''' </summary>
    Private Function Generate_STD_Glass_Code(ByVal ow As WeltaRia.Window) As String
        Generate_STD_Glass_Code = ""
        Try

            Dim glass_cat_group As String = ""

            Dim sGlassFamilyQuestion As String = ""
            ' These hold question names rather than answers, so the rest of the function can run
            ' the same code for both panel kinds; only the group and these names differ.
            Dim sStandardGlazingTypeQuestion As String = ""
            Dim sStandardGlazingMethodQuestion As String = ""
            Dim sStandardGlassEnergeticQuestion As String = ""
            Dim sGlassStrengthQuestion As String = ""
            Dim sCustomWidthQuestion As String = ""
            Dim sCustomHeightQuestion As String = ""
            Dim sGlassSizeQuestion As String = ""

            ' Sidelites read their questions from the sidelite panel group, and every other
            ' product type uses the door panel group. Three of the question names in each branch
            ' are literals rather than constants, so a renamed question in the questionnaire must
            ' be changed here as well.
            If ow.ProductType = ProductTypes.SideLite Then
                glass_cat_group = qgSIDELITEPANEL
                sGlassFamilyQuestion = qSIDELITEGLASSFAMILY
                sStandardGlazingTypeQuestion = "Sidelite Standard Glazing Type"
                sStandardGlazingMethodQuestion = "Sidelite Standard Glazing Method"
                sStandardGlassEnergeticQuestion = "Sidelite Energetic Glass"
                sGlassStrengthQuestion = qSIDELITEGLASS_STRENGTH
                sCustomWidthQuestion = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_WIDTH
                sCustomHeightQuestion = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_HEIGHT
                sGlassSizeQuestion = qSIDELITEGLASSSIZE
            Else
                glass_cat_group = qgDOORPANEL
                sGlassFamilyQuestion = qDOORPANELGLASSFAMILY
                sStandardGlazingTypeQuestion = "Standard Glazing Type"
                sStandardGlazingMethodQuestion = "Standard Glazing Method"
                sStandardGlassEnergeticQuestion = "Energetic Glass"
                sGlassStrengthQuestion = qDOORPANELGLASS_STRENGTH
                sCustomWidthQuestion = qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH
                sCustomHeightQuestion = qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT
                sGlassSizeQuestion = qDOORPANELGLASSSIZE
            End If

            Dim sGlassFamily As String

            sGlassFamily = ""
            ' The family test below is a case-insensitive substring match, so any family
            ' containing STANDARD takes this path, including families that also contain QUICK,
            ' which are handled further down.
            sGlassFamily = CSSharedFunctions.GetAnswerBackendName(ow, glass_cat_group, sGlassFamilyQuestion)

            Dim parsedWidth As String
            Dim parsedHeight As String
            Dim inputwidth As Single
            Dim inputheight As Single

            If sGlassFamily.ToUpper.Contains("STANDARD") Then

                ' H is the default prefix that the standard assembly builds on; the vent, blind,
                ' elevation and quick branches replace it entirely.
                Generate_STD_Glass_Code = "H"

                parsedWidth = ""
                parsedHeight = ""
                inputwidth = 0
                inputheight = 0


                Dim ANSsize As String

                ANSsize = ""
                ANSsize = CSSharedFunctions.GetAnswerBackendName(ow, glass_cat_group, sGlassSizeQuestion)

                ' Set only for sidelites, this flag overrides the listed size and makes the custom
                ' dimension questions the source of width and height.
                Dim CustomGlassSelected As Boolean = False

                If ow.ProductType = ProductTypes.SideLite Then
                    Dim generalSideliteType As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS)
                    ' Both sides are uppercased, so the comparison ignores case; any unit type
                    ' other than Steel Sidelite, including an unanswered one, counts as custom
                    ' glass.
                    If generalSideliteType.ToUpper <> "Steel Sidelite".ToUpper Then
                        CustomGlassSelected = True
                    End If
                End If

                ' UNANSWERED is tested before the custom flag, so it wins. Its dimensions become
                ' the literal "0"; a Clear Vent then yields "H-00VENTEN".
                If ANSsize = "UNANSWERED" Then
                    inputheight = 0
                    inputwidth = 0
                    parsedWidth = "0"
                    parsedHeight = "0"


                ElseIf ANSsize.ToUpper.Contains("CUSTOM") Or CustomGlassSelected Then
                    ' Custom size: width and height come straight from the numeric custom
                    ' questions in the chosen group.
                    inputwidth = CSSharedFunctions.GetAnswerFloatValue(ow, glass_cat_group, sCustomWidthQuestion)
                    inputheight = CSSharedFunctions.GetAnswerFloatValue(ow, glass_cat_group, sCustomHeightQuestion)
                Else
                    Dim size As PointF
                    ' A listed size name is decoded into a PointF; X is used as the width and Y as
                    ' the height.
                    size = CSSharedFunctions.DecodeHingeGlassSize(ANSsize)
                    inputheight = size.Y
                    inputwidth = size.X
                End If

                ' A zero dimension leaves its text empty in the custom and decoded branches, so a
                ' width of 0 with a height of 36 gives "HX36-..." rather than "H0X36-...". Only
                ' the UNANSWERED branch writes "0". Single.ToString follows the current culture,
                ' so a fractional size uses that culture's decimal separator.
                If inputwidth <> 0 Then
                    parsedWidth = inputwidth.ToString
                End If

                If inputheight <> 0 Then
                    parsedHeight = inputheight.ToString
                End If

                Dim glazingtype As String

                glazingtype = ""
                ' The glazing method drives the Select below. The glazing type feeds attribute 359
                ' and the CUSTOM check, and the energetic answer supplies the C or L letter.
                glazingtype = CSSharedFunctions.GetAnswerBackendName(ow, glass_cat_group, sStandardGlazingMethodQuestion)

                Dim glassdesc As String
                glassdesc = ""
                glassdesc = CSSharedFunctions.GetAnswerBackendName(ow, glass_cat_group, sStandardGlazingTypeQuestion)

                Dim glasseng As String
                glasseng = ""
                glasseng = CSSharedFunctions.GetAnswerBackendName(ow, glass_cat_group, sStandardGlassEnergeticQuestion)

                Dim glassTypeCode As String
                glassTypeCode = ""
                ' Once a branch has produced a complete code, this flag skips the size, strength
                ' and grille assembly that follows the Select.
                Dim ignoreSmartcodes As Boolean = False

                ' Each Case compares against an uppercased literal, so a match needs the backend
                ' name in upper case. A method that matches no Case leaves glassTypeCode empty and
                ' falls through to the standard assembly with an empty type letter.
                Select Case glazingtype
                    Case "Double Sealed Unit".ToUpper
                        glassTypeCode = "D"

                    ' Triple units get the type letter T but, unlike D, no grille section at the
                    ' end.
                    Case "Triple Sealed Unit".ToUpper
                        glassTypeCode = "T"
                    Case "Clear Vent".ToUpper, "Low E/Argon Vent".ToUpper
                        ignoreSmartcodes = True
                        ' Vent codes join width and height with no separator. For example, width
                        ' 22, height 48 and Clear Vent give "N-2248-Q55CL-CL", while height 36
                        ' gives "H-2236VENTEN". Only the exact text "48" selects the N form, and
                        ' Clear Vent ends in CL there but in EN in the H form.
                        Generate_STD_Glass_Code = parsedWidth & parsedHeight
                        If parsedHeight = "48" Then
                            Generate_STD_Glass_Code = "N-" & Generate_STD_Glass_Code & "-Q55CL-"

                            If glazingtype = "Clear Vent".ToUpper Then
                                Generate_STD_Glass_Code = Generate_STD_Glass_Code & "CL"
                            Else
                                Generate_STD_Glass_Code = Generate_STD_Glass_Code & "EN"
                            End If
                        Else
                            Generate_STD_Glass_Code = "H" & "-" & Generate_STD_Glass_Code & "VENT"
                            If glazingtype = "Clear Vent".ToUpper Then
                                Generate_STD_Glass_Code = Generate_STD_Glass_Code & "EN"
                            Else
                                Generate_STD_Glass_Code = Generate_STD_Glass_Code & "LE"
                            End If
                        End If
                    Case "Mini-Blinds, Raise/Lower and Tilt, Low E".ToUpper
                        ignoreSmartcodes = True
                        ' Blind and elevation codes use the same width-height concatenation
                        ' between fixed prefixes and suffixes; for example, 22 by 36 with
                        ' mini-blinds gives "O-2236-INBL-EN".
                        Generate_STD_Glass_Code = "O-" & parsedWidth & parsedHeight & "-INBL-EN"
                    Case "Elevation Vent".ToUpper
                        ignoreSmartcodes = True
                        Generate_STD_Glass_Code = "N-" & parsedWidth & parsedHeight & "-ELECL-EN"
                    Case "Elevation Vent With Georgian Grills".ToUpper
                        ignoreSmartcodes = True
                        Generate_STD_Glass_Code = "N-" & parsedWidth & parsedHeight & "-ELEWHGS-EN"
                    Case "Elevation Vent With Rectangular Grills".ToUpper
                        ignoreSmartcodes = True
                        Generate_STD_Glass_Code = "N-" & parsedWidth & parsedHeight & "-ELEWHRS-EN"
                    Case "Half Moon With Georgian Grills".ToUpper
                        ignoreSmartcodes = True
                        ' The half-moon code is a fixed string that ignores the entered size. A
                        ' QUICK family can still replace it, and a CUSTOM glazing type can still
                        ' extend it.
                        Generate_STD_Glass_Code = "H22X10HM-DT-CL-1-G1-WW-K"
                End Select

                ' This check runs after the Select, so a QUICK family replaces whatever the
                ' glazing method produced; for example, 20 by 64 gives "V-2064-SATI-EN".
                If sGlassFamily.ToUpper.Contains("QUICK") Then
                    ignoreSmartcodes = True
                    ' The width is compared as a number, so the match does not depend on the
                    ' culture's decimal separator.
                    If inputwidth = 13.5F Then
                        ' A 13.5 width replaces both dimensions and ignores the entered height, so
                        ' the code becomes "V-1379-SATI-EN".
                        parsedWidth = "13"
                        parsedHeight = "79"
                    End If
                    Generate_STD_Glass_Code = "V-" & parsedWidth & parsedHeight & "-SATI-EN"
                End If


                ' The suffix is appended to the code so far with no separator and stops the
                ' standard assembly. A plain standard code becomes "HCUSTOM-NODISCOUNT", and a 22
                ' by 36 Clear Vent becomes "H-2236VENTENCUSTOM-NODISCOUNT".
                If glassdesc.ToUpper.Contains("CUSTOM") Then
                    ignoreSmartcodes = True
                    Generate_STD_Glass_Code = Generate_STD_Glass_Code & "CUSTOM-NODISCOUNT"
                End If

                ' Standard assembly example: 22 by 36, Double Sealed Unit, Tempered, clear
                ' energetic glass. "H" becomes "H22X36-D", then "H22X36-DT-", then gains the
                ' attribute-359 code of the glazing type, then "C", then "-1", and finally the
                ' grille section.
                If Not ignoreSmartcodes Then
                    'standard logic of creating SC 
                    Dim glassShape As String = ""
                    ' Shape tags are tested in the order ROUND, HALF, OVAL against the size
                    ' answer, so a name containing more than one takes the first match. With none,
                    ' no tag is added.
                    If ANSsize.ToUpper.Contains("ROUND") Then
                        glassShape = "RD"
                    Else
                        If ANSsize.ToUpper.Contains("HALF") Then
                            glassShape = "HM"
                        Else
                            If ANSsize.ToUpper.Contains("OVAL") Then
                                glassShape = "OV"
                            End If
                        End If
                    End If
                    ' The shape tag sits right after the height and before the type letter, for
                    ' example "H22X36HM-D".
                    Generate_STD_Glass_Code = Generate_STD_Glass_Code & parsedWidth & "X" & parsedHeight & glassShape & "-" & glassTypeCode

                    Dim Stregth As String = ""
                    ' An unmatched or unanswered strength adds no letter, leaving for example
                    ' "H22X36-D-".
                    Stregth = CSSharedFunctions.GetAnswerBackendName(ow, glass_cat_group, sGlassStrengthQuestion)

                    Select Case Stregth
                        Case "Annealed".ToUpper
                            Generate_STD_Glass_Code = Generate_STD_Glass_Code & "A"
                        Case "Tempered".ToUpper
                            Generate_STD_Glass_Code = Generate_STD_Glass_Code & "T"
                        Case "Laminated".ToUpper
                            Generate_STD_Glass_Code = Generate_STD_Glass_Code & "L"
                    End Select
                    Generate_STD_Glass_Code = Generate_STD_Glass_Code & "-"
                    ' The glazing-type code comes before the energy letter in the same segment,
                    ' with no separator between them.
                    Generate_STD_Glass_Code = Generate_STD_Glass_Code & EncodeConfigurationAsSmartCode_LookupAttribute(359, glassdesc, "", "", "1")
                    ' CLEAR is checked before LOW, so an answer containing both yields C; an
                    ' answer containing neither adds nothing.
                    If glasseng.ToUpper.Contains("CLEAR") Then
                        Generate_STD_Glass_Code = Generate_STD_Glass_Code & "C"
                    Else
                        If glasseng.ToUpper.Contains("LOW") Then
                            Generate_STD_Glass_Code = Generate_STD_Glass_Code & "L"
                        End If
                    End If

                    Generate_STD_Glass_Code = Generate_STD_Glass_Code & "-" & "1"

                    ' Only double sealed units get a grille section: "-", two colour codes, "-",
                    ' the grille application code, "-", the grille pattern code, and an optional
                    ' X.
                    If glassTypeCode = "D" Then
                        Dim sectionEnd As String = "-"
                        Dim sColor As String
                        Dim sieColor As String = ""
                        sieColor = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Grille Color")
                        ' Both colour slots default to the attribute-361 code of the grille
                        ' colour; painting can only override them.
                        sColor = EncodeConfigurationAsSmartCode_LookupAttribute(361, sieColor, "", "", "1")
                        ' When Paint Grilles contains YES, the painted configuration overrides the
                        ' slots. Exterior-only replaces sash via 356, interior-only replaces
                        ' spacer via 357, and same colour both sides replaces both via 355.
                        ' Different colours take sash from the exterior colour via 356 and spacer
                        ' from the interior colour via 357. Any other configuration keeps the
                        ' grille colour in both slots.
                        If CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Paint Grilles").ToUpper.Contains("YES") Then
                            Dim spacer As String = sColor
                            Dim sash As String = sColor
                            Dim sPaintedGA As String = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted grill configuration")
                            Select Case sPaintedGA
                                Case "Painted Exterior Side Only".ToUpper
                                    Dim sPaintedCA As String = "" 'redefining here
                                    sPaintedCA = EncodeConfigurationAsSmartCode_LookupAttribute(356, CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted Color"), "", "", "1")
                                    sash = sPaintedCA
                                Case "Painted Interior Side Only".ToUpper
                                    Dim sPaintedCA As String = "" 'redefining here
                                    sPaintedCA = EncodeConfigurationAsSmartCode_LookupAttribute(357, CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted Color"), "", "", "1")
                                    spacer = sPaintedCA
                                Case "Painted Interior and Exterior".ToUpper
                                    Dim sPaintedCA As String = "" 'redefining here
                                    sPaintedCA = EncodeConfigurationAsSmartCode_LookupAttribute(355, CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted Color"), "", "", "1")
                                    spacer = sPaintedCA
                                    sash = sPaintedCA
                                Case "Painted Exterior And Interior Different Colors".ToUpper
                                    Dim sPaintedBothCA_INT As String = "" 'redefining here
                                    Dim sPaintedBothCA_EXT As String = "" 'redefining here
                                    sPaintedBothCA_EXT = EncodeConfigurationAsSmartCode_LookupAttribute(356, CSSharedFunctions.GetGrilleAnswerBackendName(ow, qCOLORFINISH__EXTERIOR_COLOR), "", "", "1")
                                    sPaintedBothCA_INT = EncodeConfigurationAsSmartCode_LookupAttribute(357, CSSharedFunctions.GetGrilleAnswerBackendName(ow, qCOLORFINISH__INTERIOR_COLOR), "", "", "1")
                                    spacer = sPaintedBothCA_INT
                                    sash = sPaintedBothCA_EXT
                            End Select
                            ' Sash is written before spacer, so their order in the code is fixed
                            ' regardless of which one was painted.
                            sectionEnd = sectionEnd & sash & spacer & "-"
                        Else
                            sectionEnd = sectionEnd & sColor & sColor & "-"
                        End If

                        Dim grille_pattern_configuration As Integer = -1
                        ' The integer indexes from the window's grille pattern and application
                        ' objects are converted to text and looked up through attributes 362 and
                        ' 140, with the application code written first.
                        grille_pattern_configuration = ow.Grillepattern.GPI
                        Dim grille_application_Configuration As Integer = -1
                        grille_application_Configuration = ow.Grilleapp.GAI
                        sectionEnd = sectionEnd & EncodeConfigurationAsSmartCode_LookupAttribute(140, grille_application_Configuration.ToString, "", "", "1")


                        sectionEnd = sectionEnd & "-"
                        sectionEnd = sectionEnd & EncodeConfigurationAsSmartCode_LookupAttribute(362, grille_pattern_configuration.ToString, "", "", "1")

                        ' Only the first glass item is consulted. X is added when its Grille
                        ' Division Type is answered with anything other than Typical, compared
                        ' case-insensitively. A missing question or answer adds nothing.
                        If ow.glass.Count > 0 Then
                            Dim tempglass As WeltaRia.Glass
                            tempglass = ow.glass.Item(0)
                            If Not tempglass.Questions.Item("Grille Division Type") Is Nothing Then
                                If Not tempglass.Questions.Item("Grille Division Type").CurrentAnswer Is Nothing Then

                                    If tempglass.Questions.Item("Grille Division Type").CurrentAnswerBackendName.ToUpper = "Typical".ToUpper Then
                                    Else
                                        sectionEnd = sectionEnd & "X"
                                    End If
                                End If
                            End If
                        End If

                        ' When the colours encode to empty and both grille lookups return N, the
                        ' section is "--N-N". It is dropped, leaving the code ending at "-1".
                        If sectionEnd = "-N-N" Or sectionEnd = "--N-N" Then
                            sectionEnd = ""
                        End If
                        Generate_STD_Glass_Code = Generate_STD_Glass_Code & sectionEnd
                    End If

                End If

            End If

        Catch ex As Exception
            ' Any exception, for example from a window without a grille pattern or application
            ' object, discards the partial code and returns empty.
            Generate_STD_Glass_Code = ""
        End Try


    End Function


    ''' <summary>
    ''' Returns "" for every series other than 20. Inside, the first branch repeats the standard
    ''' door path of Generate_STD_Glass_Code and the second builds a code from the panel letter;
    ''' both then receive the moulding and paint suffixes.
    ''' </summary>
    Private Function EncodeConfigurationAsSmartCodeDoorlite(ByVal ow As WeltaRia.Window) As String
        EncodeConfigurationAsSmartCodeDoorlite = ""
        If ow.SeriesID = 20 Then
            Try

                Dim Panel As String = ""
                Dim sGlassFamily As String = ""

                sGlassFamily = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSFAMILY)
                ' Panel holds the attribute-331 code of the glass family. For STANDARD families it
                ' is overwritten with H; otherwise its letter selects the family-specific question
                ' used below.
                Panel = EncodeConfigurationAsSmartCode_LookupAttribute(331, sGlassFamily, "", "", "1")

                If sGlassFamily.ToUpper.Contains("STANDARD") Then
                    Panel = "H"
                    EncodeConfigurationAsSmartCodeDoorlite = Panel
                    Dim parsedWidth As String
                    Dim parsedHeight As String
                    parsedWidth = ""
                    parsedHeight = ""
                    Dim inputwidth As Single
                    Dim inputheight As Single
                    inputwidth = 0
                    inputheight = 0
                    ' Unlike Generate_STD_Glass_Code, this path reads the custom width and height
                    ' questions whatever the size answer says; the size answer is used only for
                    ' the shape tag. A zero dimension leaves its text empty.
                    inputwidth = CSSharedFunctions.GetAnswerFloatValue(ow, qgDOORPANEL, qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH)
                    inputheight = CSSharedFunctions.GetAnswerFloatValue(ow, qgDOORPANEL, qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT)

                    If inputwidth <> 0 Then
                        parsedWidth = inputwidth.ToString
                    End If
                    If inputheight <> 0 Then
                        parsedHeight = inputheight.ToString
                    End If

                    Dim ANSsize As String
                    ANSsize = ""
                    ANSsize = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSSIZE)
                    Dim glazingtype As String
                    glazingtype = ""
                    glazingtype = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, "Standard Glazing Method")
                    Dim glassdesc As String
                    glassdesc = ""
                    glassdesc = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, "Standard Glazing Type")

                    Dim glasseng As String
                    glasseng = ""
                    glasseng = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, "Energetic Glass")

                    Dim glassTypeCode As String
                    glassTypeCode = ""
                    Dim ignoreSmartcodes As Boolean = False

                    ' Only the two sealed-unit types, the two vents and the mini-blind option are
                    ' recognised here. Elevation and half-moon methods and QUICK families go
                    ' through the standard assembly, and no CUSTOM glazing-type suffix is added.
                    Select Case glazingtype
                        Case "Double Sealed Unit".ToUpper
                            glassTypeCode = "D"
                        Case "Triple Sealed Unit".ToUpper
                            glassTypeCode = "T"
                        Case "Clear Vent".ToUpper, "Low E/Argon Vent".ToUpper
                            ignoreSmartcodes = True
                            ' The vent rules match the other function; for example, 22 by 48 with
                            ' Low E/Argon Vent gives "N-2248-Q55CL-EN".
                            EncodeConfigurationAsSmartCodeDoorlite = parsedWidth & parsedHeight
                            If parsedHeight = "48" Then
                                EncodeConfigurationAsSmartCodeDoorlite = "N-" & EncodeConfigurationAsSmartCodeDoorlite & "-Q55CL-"

                                If glazingtype = "Clear Vent".ToUpper Then
                                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "CL"
                                Else
                                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "EN"
                                End If
                            Else
                                EncodeConfigurationAsSmartCodeDoorlite = "H" & "-" & EncodeConfigurationAsSmartCodeDoorlite & "VENT"
                                If glazingtype = "Clear Vent".ToUpper Then
                                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "EN"
                                Else
                                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "LE"
                                End If
                            End If
                        Case "Mini-Blinds, Raise/Lower and Tilt, Low E".ToUpper
                            ignoreSmartcodes = True
                            EncodeConfigurationAsSmartCodeDoorlite = "O-" & parsedWidth & parsedHeight & "-INBL-EN"
                    End Select

                    ' Same assembly order as in Generate_STD_Glass_Code: size and shape, type
                    ' letter, strength letter, glazing-type code with energy letter, "-1", then
                    ' the grille section for D.
                    If Not ignoreSmartcodes Then
                        'standard logic of creating SC 
                        Dim glassShape As String = ""
                        If ANSsize.ToUpper.Contains("ROUND") Then
                            glassShape = "RD"
                        Else
                            If ANSsize.ToUpper.Contains("HALF") Then
                                glassShape = "HM"
                            Else
                                If ANSsize.ToUpper.Contains("OVAL") Then
                                    glassShape = "OV"
                                End If
                            End If
                        End If
                        ' If no glazing method matched, glassTypeCode is empty, so a 30 by 64 oval
                        ' reads "H30X64OV-" before the strength letter.
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & parsedWidth & "X" & parsedHeight & glassShape & "-" & glassTypeCode

                        Dim Stregth As String = ""
                        Stregth = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASS_STRENGTH)

                        Select Case Stregth
                            Case "Annealed".ToUpper
                                EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "A"
                            Case "Tempered".ToUpper
                                EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "T"
                            Case "Laminated".ToUpper
                                EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "L"
                        End Select
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "-"
                        ' Attribute 359 maps the glazing type just as in the other function, so
                        ' both produce the same segment for the same answer.
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(359, glassdesc, "", "", "1")
                        If glasseng.ToUpper.Contains("CLEAR") Then
                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "C"
                        Else
                            If glasseng.ToUpper.Contains("LOW") Then
                                EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "L"
                            End If
                        End If

                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "-" & "1"

                        ' The grille section is built as in Generate_STD_Glass_Code, but here it
                        ' is appended without the check that drops an all-N section.
                        If glassTypeCode = "D" Then
                            Dim sectionEnd As String = "-"
                            Dim sColor As String
                            Dim sieColor As String = ""
                            sieColor = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Grille Color")
                            sColor = EncodeConfigurationAsSmartCode_LookupAttribute(361, sieColor, "", "", "1")
                            If CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Paint Grilles").ToUpper.Contains("YES") Then
                                Dim spacerCA As String = sColor
                                Dim sashCA As String = sColor
                                Dim sPaintedGA As String = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted grill configuration")
                                Select Case sPaintedGA
                                    Case "Painted Exterior Side Only".ToUpper
                                        Dim sPaintedCA As String = "" 'redefining here
                                        sPaintedCA = EncodeConfigurationAsSmartCode_LookupAttribute(356, CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted Color"), "", "", "1")
                                        sashCA = sPaintedCA
                                    Case "Painted Interior Side Only".ToUpper
                                        Dim sPaintedCA As String = "" 'redefining here
                                        sPaintedCA = EncodeConfigurationAsSmartCode_LookupAttribute(357, CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted Color"), "", "", "1")
                                        spacerCA = sPaintedCA
                                    Case "Painted Interior and Exterior".ToUpper
                                        Dim sPaintedCA As String = "" 'redefining here
                                        sPaintedCA = EncodeConfigurationAsSmartCode_LookupAttribute(355, CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted Color"), "", "", "1")
                                        spacerCA = sPaintedCA
                                        sashCA = sPaintedCA
                                    Case "Painted Exterior And Interior Different Colors".ToUpper
                                        Dim sPaintedBothCA_INT As String = "" 'redefining here
                                        Dim sPaintedBothCA_EXT As String = "" 'redefining here
                                        sPaintedBothCA_EXT = EncodeConfigurationAsSmartCode_LookupAttribute(356, CSSharedFunctions.GetGrilleAnswerBackendName(ow, qCOLORFINISH__EXTERIOR_COLOR), "", "", "1")
                                        sPaintedBothCA_INT = EncodeConfigurationAsSmartCode_LookupAttribute(357, CSSharedFunctions.GetGrilleAnswerBackendName(ow, qCOLORFINISH__INTERIOR_COLOR), "", "", "1")
                                        spacerCA = sPaintedBothCA_INT
                                        sashCA = sPaintedBothCA_EXT
                                End Select
                                sectionEnd = sectionEnd & sashCA & spacerCA & "-"
                            Else
                                sectionEnd = sectionEnd & sColor & sColor & "-"
                            End If


                            Dim grille_pattern_configuration As Integer = -1
                            grille_pattern_configuration = ow.Grillepattern.GPI
                            Dim grille_application_Configuration As Integer = -1
                            grille_application_Configuration = ow.Grilleapp.GAI
                            sectionEnd = sectionEnd & EncodeConfigurationAsSmartCode_LookupAttribute(140, grille_application_Configuration.ToString, "", "", "1")


                            sectionEnd = sectionEnd & "-"
                            sectionEnd = sectionEnd & EncodeConfigurationAsSmartCode_LookupAttribute(362, grille_pattern_configuration.ToString, "", "", "1")

                            ' Only the first glass item's Grille Division Type is read; any answer
                            ' other than Typical appends X.
                            If ow.glass.Count > 0 Then
                                Dim tempglass As WeltaRia.Glass
                                tempglass = ow.glass.Item(0)

                                If Not tempglass.Questions.Item("Grille Division Type") Is Nothing Then
                                    If Not tempglass.Questions.Item("Grille Division Type").CurrentAnswer Is Nothing Then

                                        If tempglass.Questions.Item("Grille Division Type").CurrentAnswerBackendName.ToUpper = "Typical".ToUpper Then
                                        Else

                                            sectionEnd = sectionEnd & "X"
                                        End If
                                    End If
                                End If
                            End If

                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & sectionEnd
                        End If
                    End If

                Else

                    ' For non-standard families the code is the panel letter, "-", the
                    ' attribute-409 code of the size answer, "-", and then a family-specific
                    ' detail code. For panel N, caming N/A and clear glass, it reads
                    ' "N-<size>-<detail>-CL".
                    EncodeConfigurationAsSmartCodeDoorlite = Panel

                    'glass size encoding logic
                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "-"
                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(409, CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSSIZE), "", "", "1")
                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "-"
                    ' Each panel letter reads its own question through its own attribute. A letter
                    ' with no Case leaves the code ending in "-", which then gets a second "-"
                    ' below, giving "--" before the energy tag.
                    Select Case Panel
                        Case "N"
                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(335, CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSNOVATECH), "", "", "1")
                        Case "O"
                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(481, CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSODL), "", "", "1")
                        Case "V"
                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(349, CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSVERRESELECT), "", "", "1")
                        Case "S"
                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(344, CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSSPECIALTY), "", "", "1")
                        Case "T"
                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(346, CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSTRIMLITE), "", "", "1")
                        Case "A"
                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(351, CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSVITREART), "", "", "1")
                    End Select

                    ' The caming segment is added only when its answer is not exactly "N/A"; any
                    ' other value is looked up through attribute 353.
                    If CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSCAMING) <> "N/A" Then
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "-"
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & EncodeConfigurationAsSmartCode_LookupAttribute(353, CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSCAMING), "", "", "1")

                    End If

                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "-"

                    Dim glasseng As String
                    glasseng = ""
                    glasseng = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, "Energetic Glass")

                    ' Non-standard codes use two-letter energy tags, CL for clear and EN for
                    ' low-E, with CLEAR winning when both appear. The standard branch uses single
                    ' letters instead.
                    If glasseng.ToUpper.Contains("CLEAR") Then
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "CL"
                    Else
                        If glasseng.ToUpper.Contains("LOW") Then
                            EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & "EN"
                        End If
                    End If

                End If

                Dim glassmould As String
                glassmould = ""
                ' This runs after both branches. Unanswered and No Glass Moulding add nothing,
                ' each listed moulding adds a " -M:" tag after a space, and an unlisted moulding
                ' adds nothing.
                glassmould = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, "Glass Moulding")
                Select Case glassmould

                    Case "Unanswered".ToUpper
                    Case "No Glass Moulding".ToUpper

                    Case "Flat Resin Glass Moulding".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:CFLAT"
                    Case "Woodgrain Finish Resin Glass Moulding".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:RWOOD"
                    Case "PVC Interior / PVC Exterior".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:CPVC"
                    Case "PVC Interior / Aluminum Ext".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:ALU"
                    Case "Stainable Woodgrain Glass Moulding".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:SWOOD"
                    Case "Craftsman Flat".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:FCRAFT"
                    ' The doubled quotes in the literal stand for two quote characters, so the
                    ' answer must contain them exactly. This option shares FCRAFT with Craftsman
                    ' Flat.
                    Case "Craftsman Flushmount (for 3/4"""" Glass)".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:FCRAFT"
                    Case "Contemporary PVC".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:MPVC"
                    Case "Woodgrain PVC".ToUpper
                        EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -M:WPVC"
                End Select

                Dim painted As String
                painted = ""
                painted = CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORFINISH, qCOLORFINISH__PAINT)
                ' PAINTED is added only when a moulding tag was written and the paint answer is
                ' neither NO nor empty, compared case-insensitively. For example, a woodgrain
                ' resin moulding with a paint answer of YES ends the code in " -M:RWOOD -PAINTED".
                If EncodeConfigurationAsSmartCodeDoorlite.Contains("-M:") AndAlso (Not painted.ToUpper = "NO" And Not painted.ToUpper = "") Then
                    EncodeConfigurationAsSmartCodeDoorlite = EncodeConfigurationAsSmartCodeDoorlite & " -PAINTED"
                End If

            Catch ex As Exception
                ' Any exception returns "", even if a code was partly built.
                EncodeConfigurationAsSmartCodeDoorlite = ""
            End Try
        End If

    End Function
#End Region

End Class
