Imports WeltaRia
Imports WeltaRia.ClassLibrary
Imports WeltaRia.WindowClassLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Constants"
#Region "Constants - Groups"
#End Region
#Region "Constants - Door Questions"
#End Region
#Region "Constants - Frame Questions"
#End Region
#Region "Constants - Door Panel Questions"
#End Region
#Region "Constants - Sidelite Panel Questions"
#End Region
#Region "Constants - Hardware Questions"
#End Region
#Region "Constants - Color and Finish Questions"
#End Region

#End Region


#Region "Private Helper Functions - Individual Call Out Encoding"
    '-------------------------------------------------------------------
    ' Icon Code Generation Functions: Window

    Private Function EncodeHingeConfigurationAsSmartCodeWindowGlass( _
        ByVal ow As WeltaRia.Window, Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full) As String

        ' This builds the glass call-out for one door or sidelite panel. Vendor glass families
        ' give name, caming and energy. Standard Complete Line builds a code from its own
        ' answers. Cut-out and bore families give fixed codes.
        Dim aEncodedValue As String = ""

        Dim aGlassFamily As String = ""

        Dim aGroup As String = ""
        Dim aGlassNameQuestion As String = ""
        Dim aCamingQuestion As String = ""
        Dim aEnergyQuestion As String = ""
        Dim aGlassSizeQuestion As String = ""
        Dim aTextureQuestion As String = ""
        Dim aInstallationQuestion As String = ""
        Dim aGlassTypeQuestion As String = ""
        Dim aAnnealedStrengthQuestion As String = ""

        Dim aisSidelite As Boolean = False

        aGroup = ""
        aGlassNameQuestion = ""
        aCamingQuestion = ""
        aEnergyQuestion = ""
        aGlassSizeQuestion = ""
        aTextureQuestion = ""
        aInstallationQuestion = ""
        aGlassTypeQuestion = ""
        aAnnealedStrengthQuestion = ""

        Dim aNovatechSpecificValue As String
        Dim aTrimliteSpecificValue As String
        Dim aSpecialtySpecificValue As String
        Dim aVerreSpecificValue As String
        Dim aVitreArtSpecificValue As String
        Dim aODLSpecificValue As String
        Dim aStandardSpecifivValue As String

        Dim aglassStrengthTempValue As String
        Dim aGlassTypeTempValue As String
        Dim aEnergyGlassTempValue As String
        Dim aInstallationTempValue As String

        aisSidelite = False

        '----------------------------------------------------------------------
        ' Set Product Type handling for this window.
        Select Case ow.ProductType

            ' Only SideLite reads the sidelite question set. Every other product type reads
            ' the door panel questions. Some question names here are literal strings rather
            ' than constants.
            Case ProductTypes.SideLite
                aisSidelite = True

                aGroup = qgSIDELITEPANEL
                aGlassSizeQuestion = qSIDELITEGLASSSIZE
                aGlassTypeQuestion = qSIDELITEGLASSFAMILY
                aInstallationQuestion = "Sidelite Standard Glazing Method"
                aTextureQuestion = "Sidelite Standard Glazing Type"
                aCamingQuestion = qSIDELITEGLASSCAMING
                aEnergyQuestion = "Sidelite Energetic Glass"
                aAnnealedStrengthQuestion = qSIDELITEGLASS_STRENGTH

            Case Else
                aisSidelite = False

                aGroup = qgDOORPANEL
                aGlassSizeQuestion = qDOORPANELGLASSSIZE
                aGlassTypeQuestion = qDOORPANELGLASSFAMILY
                aInstallationQuestion = "Standard Glazing Method"
                aTextureQuestion = "Standard Glazing Type"
                aCamingQuestion = qDOORPANELGLASSCAMING
                aEnergyQuestion = "Energetic Glass"
                aAnnealedStrengthQuestion = qDOORPANELGLASS_STRENGTH

        End Select

        ' Both the answer and every Case label below are uppercased, so the match does not
        ' depend on the case of the stored backend name. A family with no matching Case
        ' returns an empty string.
        aGlassFamily = CSSharedFunctions.GetAnswerBackendName(ow, aGroup, aGlassTypeQuestion).ToUpper

        '-----------------------------------------------------------------------
        ' Hierachy for this is different than most. This one uses the selected glass vendor
        ' instead of the actual Answer Response. This is because the glass size can have different
        ' values between different vendors.
        ' The structure is:
        '   - Glass Family
        '   - [Vendor] Glass Name
        '   - Glass Size
        '   - Glass Caming
        '   - Energy
        '   
        ' If any of these break, this function blows up. Keep checking for non-existent Answer things
        ' so the code can encode the encounter.
        '

        Select Case aGlassFamily

            ' No Glass returns an empty code at once.
            Case "No Glass".ToUpper : Return aEncodedValue

            ' Every vendor case follows one pattern: pick the door or sidelite glass-name
            ' question, then return the name, caming and energy code from the shared helper.
            Case "Novatech Quick Ship Glass".ToUpper, _
                "Novatech Complete Line Glass".ToUpper
                aNovatechSpecificValue = ""
                If aGlassFamily.Contains("QUICK") Then aGlassFamily = "Q"

                aGlassFamily += "NV"

                ' Note: This does not run the update process which would put in all of the 
                ' sub questions.
                If aisSidelite Then
                    aGlassNameQuestion = qSIDELITEGLASSNOVATECH

                Else
                    aGlassNameQuestion = qDOORPANELGLASSNOVATECH

                End If

                ' Get the Caming Options
                aEncodedValue = EncodeHingeConfigurationAsSmartCodeDecliteInformation( _
                                                                         ow, aGroup, aGlassSizeQuestion, aGlassNameQuestion, aCamingQuestion, aEnergyQuestion)

            Case "Specialty Quick Ship Glass".ToUpper, _
                "Specialty Complete Line Glass".ToUpper
                aSpecialtySpecificValue = ""
                If aGlassFamily.Contains("QUICK") Then aGlassFamily = "Q"

                aGlassFamily += "SP"

                ' Note: This does not run the update process which would put in all of the 
                ' sub questions.
                If aisSidelite Then
                    aGlassNameQuestion = qSIDELITEGLASSSPECIALTY

                Else
                    aGlassNameQuestion = qDOORPANELGLASSSPECIALTY

                End If

                ' Get the Caming Options
                aEncodedValue = EncodeHingeConfigurationAsSmartCodeDecliteInformation( _
                                                                         ow, aGroup, aGlassSizeQuestion, aGlassNameQuestion, aCamingQuestion, aEnergyQuestion)

            Case "Verre Quick Ship Select".ToUpper, _
                "Verre Complete Line Select".ToUpper
                aVerreSpecificValue = ""
                If aGlassFamily.Contains("QUICK") Then aGlassFamily = "Q"

                aGlassFamily += "VS"
                ' Note: This does not run the update process which would put in all of the 
                ' sub questions.
                If aisSidelite Then
                    aGlassNameQuestion = qSIDELITEGLASSVERRESELECT

                Else
                    aGlassNameQuestion = qDOORPANELGLASSVERRESELECT

                End If

                ' Get the Caming Options
                aEncodedValue = EncodeHingeConfigurationAsSmartCodeDecliteInformation( _
                                                                         ow, aGroup, aGlassSizeQuestion, aGlassNameQuestion, aCamingQuestion, aEnergyQuestion)

            Case "Trimlite Quick Ship Glass".ToUpper, _
                "Trimlite Complete Line Glass".ToUpper
                aTrimliteSpecificValue = ""
                If aGlassFamily.Contains("QUICK") Then aGlassFamily = "Q"

                aGlassFamily += "TL"

                ' Note: This does not run the update process which would put in all of the 
                ' sub questions.
                If aisSidelite Then
                    aGlassNameQuestion = qSIDELITEGLASSTRIMLITE

                Else
                    aGlassNameQuestion = qDOORPANELGLASSTRIMLITE

                End If

                ' Get the Caming Options
                aEncodedValue = EncodeHingeConfigurationAsSmartCodeDecliteInformation( _
                                                                         ow, aGroup, aGlassSizeQuestion, aGlassNameQuestion, aCamingQuestion, aEnergyQuestion)

            Case "Vitre-Art Quick Ship Glass".ToUpper, _
                "Vitre-Art Complete Line Glass".ToUpper
                aVitreArtSpecificValue = ""
                If aGlassFamily.Contains("QUICK") Then aGlassFamily = "Q"

                aGlassFamily += "VA"

                ' Note: This does not run the update process which would put in all of the 
                ' sub questions.
                If aisSidelite Then
                    aGlassNameQuestion = qSIDELITEGLASSVITREART

                Else
                    aGlassNameQuestion = qDOORPANELGLASSVITREART

                End If

                ' Get the Caming Options
                aEncodedValue = EncodeHingeConfigurationAsSmartCodeDecliteInformation( _
                                                                         ow, aGroup, aGlassSizeQuestion, aGlassNameQuestion, aCamingQuestion, aEnergyQuestion)

            Case "ODL Complete Line Glass".ToUpper
                aODLSpecificValue = ""
                If aGlassFamily.Contains("QUICK") Then aGlassFamily = "Q"

                aGlassFamily += "OD"

                ' Note: This does not run the update process which would put in all of the 
                ' sub questions.
                If aisSidelite Then
                    aGlassNameQuestion = qSIDELITEGLASSODL

                Else
                    aGlassNameQuestion = qDOORPANELGLASSODL

                End If

                ' Get the Caming Options
                aEncodedValue = EncodeHingeConfigurationAsSmartCodeDecliteInformation( _
                                                                         ow, aGroup, aGlassSizeQuestion, aGlassNameQuestion, aCamingQuestion, aEnergyQuestion)

            Case "Standard Complete Line".ToUpper

                aStandardSpecifivValue = ""

                aInstallationTempValue = CSSharedFunctions.GetAnswerBackendName(ow, aGroup, aInstallationQuestion).ToUpper
                aGlassTypeTempValue = CSSharedFunctions.GetAnswerBackendName(ow, aGroup, aTextureQuestion).ToUpper
                aEnergyGlassTempValue = CSSharedFunctions.GetAnswerBackendName(ow, aGroup, aEnergyQuestion).ToUpper
                aglassStrengthTempValue = CSSharedFunctions.GetAnswerBackendName(ow, aGroup, aAnnealedStrengthQuestion).ToUpper

                ' Economy and SKU read only the installation answer. Strength, texture and
                ' energy are fetched but left out of the code in these modes.
                If (ConfigMode = HingeConfigurationEncodingMode.Economy) _
                    Or (ConfigMode = HingeConfigurationEncodingMode.SKU) Then

                    ' When selecting "Economy" mode or "SKU" we are typically skipping the process of walking
                    ' through all the questions. In these cases, we are not marking the glass questions
                    ' as answered. However, we will most likely have the "Standard Complete Line" product questions
                    ' allready answered.
                    '
                    ' So checking for glass answers being the current answer will not work.
                    '
                    ' Instead we are going to look for the product answer.
                    Select Case aInstallationTempValue
                        Case "Double Sealed Unit".ToUpper
                            aStandardSpecifivValue = "DT-CL"
                            ' Only DT-CL gets the grille suffix. VT-CL and MB-CL are returned
                            ' bare, and any other installation value leaves the whole code
                            ' empty.
                            aStandardSpecifivValue += EncodeHingeConfigurationAsSmartCodeWindowGrilles(ow, ConfigMode)

                        Case "Low E/Argon Vent".ToUpper
                            aStandardSpecifivValue = "VT-CL"

                        Case "Mini-Blinds, Raise/Lower and Tilt, Low E".ToUpper
                            aStandardSpecifivValue = "MB-CL"
                    End Select

                Else

                    '
                    ' Different Code block for "Full" code. 
                    '
                    ' Loop through the installation combinations and look for a specific response.
                    If (aInstallationTempValue <> "") And (aInstallationTempValue <> "CUSTOM") Then
                        ' The installation value becomes the leading letters of the Full code.
                        ' Installation values not listed add nothing, and the strength letter
                        ' then comes first.
                        Select Case aInstallationTempValue
                            Case "Double Sealed Unit".ToUpper
                                aStandardSpecifivValue = "D"

                            Case "Triple Sealed Unit".ToUpper
                                aStandardSpecifivValue = "T"

                            Case "Low E/Argon Vent".ToUpper
                                aStandardSpecifivValue = "VENTLW"

                            Case "Clear Vent".ToUpper
                                aStandardSpecifivValue = "VENTCL"

                            Case "Mini-Blinds, Raise/Lower and Tilt, Low E".ToUpper
                                aStandardSpecifivValue = "MB"

                            Case "Elevation Vent".ToUpper
                                aStandardSpecifivValue = "ELECL"

                            Case "Elevation Vent With Georgian Grills".ToUpper
                                aStandardSpecifivValue = "ELEWHG"

                            Case "Elevation Vent With Rectangular Grills".ToUpper
                                aStandardSpecifivValue = "ELEWHR"

                            Case "Half Moon With Georgian Grills".ToUpper
                                aStandardSpecifivValue = "MOON"

                        End Select
                    End If
                    ' Loop through the glass strength.
                    If (aglassStrengthTempValue <> "") And (aglassStrengthTempValue <> "CUSTOM") Then
                        ' NON is tested before ANNEALED because a value such as NON-ANNEALED
                        ' contains both words and must give N, not L. Anything that is
                        ' neither, and not empty or CUSTOM, gives T.
                        If aglassStrengthTempValue.Contains("NON") Then
                            aStandardSpecifivValue += "N"

                        ElseIf aglassStrengthTempValue.Contains("ANNEALED") Then
                            aStandardSpecifivValue += "L"

                        Else
                            aStandardSpecifivValue += "T"

                        End If
                    End If

                    ' Loop through the glass texture
                    aStandardSpecifivValue += "-"
                    ' A dash is always written before the texture, even when nothing precedes
                    ' it. GREY and CHINCHILLA get fixed letters. Any other texture uses its
                    ' first letter, which is known to exist because empty was excluded. CUSTOM
                    ' gives X.
                    If (aGlassTypeTempValue <> "") And (aGlassTypeTempValue <> "CUSTOM") Then
                        If aGlassTypeTempValue = "GREY" Then
                            aStandardSpecifivValue += "Y"

                        ElseIf aGlassTypeTempValue = "CHINCHILLA" Then
                            aStandardSpecifivValue += "H"

                        Else
                            aStandardSpecifivValue += aGlassTypeTempValue.Substring(0, 1)

                        End If
                    ElseIf aGlassTypeTempValue = "CUSTOM" Then
                        aStandardSpecifivValue += "X"
                    End If

                    ' Check the energy glass setting
                    If aEnergyGlassTempValue.Contains("CLEAR") Then
                        ' CLEAR is tested before LOW, so a value containing both gives C. An
                        ' empty or unmatched energy answer adds nothing.
                        aStandardSpecifivValue += "C"

                    ElseIf aEnergyGlassTempValue.Contains("LOW") Then
                        aStandardSpecifivValue += "L"
                    End If
                    '
                    'Add Spacer value
                    aStandardSpecifivValue += "-1"
                    ' The spacer "-1" is always written before the grille suffix in Full mode.
                    aStandardSpecifivValue += EncodeHingeConfigurationAsSmartCodeWindowGrilles(ow, ConfigMode)
                End If

                ' For a double sealed unit with tempered strength, a texture starting with R,
                ' low-E energy and unpainted white grilles with no grille data, Full gives
                ' "DT-RL-1--WW-".
                aEncodedValue = aStandardSpecifivValue

            Case "Cut Out - No Glass, With Glass Moulding".ToUpper
                aEncodedValue = "CG"

            ' CU is returned in every mode.
            Case "Bore No Glass".ToUpper
                If ConfigMode = HingeConfigurationEncodingMode.Economy Then
                    aEncodedValue = "CU"

                Else
                    aEncodedValue = "CU"
                End If
        End Select

        Return aEncodedValue
    End Function

    ''' <summary>
    ''' This builds up to two digits: the parent set's base product type, then its
    ''' configuration. For example, Door with Slider gives "91". A type not listed contributes
    ''' nothing, so Notset alone gives "0". No parent gives an empty string.
    ''' </summary>
    Private Function EncodeHingeConfigurationAsSmartCodeWindowsetDefinition( _
        ByVal ow As WeltaRia.Window) As String

        Dim aEncodedValue As String = ""

        ' If there are no values, return a NULL
        If ow.ParentWindowset Is Nothing Then
            Return aEncodedValue

        End If

        Select Case ow.ParentWindowset.BaseProductType
            Case ProductTypes.Bay, ProductTypes.Bow, ProductTypes.BayBow
                aEncodedValue = "2"

            Case ProductTypes.Door
                aEncodedValue = "9"

            Case ProductTypes.SideLite
                aEncodedValue = "0"

            Case ProductTypes.PatioDoorVinyl
                aEncodedValue = "1"

            Case ProductTypes.AtticWindows
                aEncodedValue = "3"

            Case ProductTypes.GardenWindows
                aEncodedValue = "4"

        End Select

        Select Case ow.ParentWindowset.ProductConfiguration

            ' Frenchdouble and Notset share the digit 0, so the code cannot tell them apart.
            Case Is = ProductConfigurations.Frenchdouble
                aEncodedValue += "0"

            Case Is = ProductConfigurations.Notset
                aEncodedValue += "0"

            Case Is = ProductConfigurations.Slider
                aEncodedValue += "1"

            Case Is = ProductConfigurations.Slider_4bar
                aEncodedValue += "2"

        End Select

        Return aEncodedValue
    End Function

    ''' <summary>
    ''' The result is always "name-caming-energy" in that order, e.g. answers X, Y and Z give
    ''' "X-Y-Z". Empty answers still keep both dashes, so all empty gives "--". The glass size
    ''' answer is read but does not appear in the result.
    ''' </summary>
    Private Function EncodeHingeConfigurationAsSmartCodeDecliteInformation( _
                    ByVal ow As WeltaRia.Window, _
                    ByVal QGroup As String, _
                    ByVal qGlassSize As String, _
                    ByVal qGlassName As String, _
                    ByVal qGlassCaming As String, _
                    ByVal qGlassEnergy As String) As String

        Dim aOutput As String = ""
        Dim aGlassName As String = ""
        Dim aGlassCaming As String = ""
        Dim aEnergy As String = ""
        Dim aGlassSize As String = ""

        ' Get the caming options
        '
        ' NOTE: This does not run the dependent questions.
        ' 
        aGlassName = CSSharedFunctions.GetAnswerBackendName(ow, QGroup, qGlassName)
        aGlassCaming = CSSharedFunctions.GetAnswerBackendName(ow, QGroup, qGlassCaming)
        aEnergy = CSSharedFunctions.GetAnswerBackendName(ow, QGroup, qGlassEnergy)
        aGlassSize = CSSharedFunctions.GetAnswerBackendName(ow, QGroup, qGlassSize)

        aOutput = aGlassName & "-" & aGlassCaming & "-" & aEnergy

        Return aOutput
    End Function

    ''' <summary>
    ''' SKU and Economy give only "6P". Full gives a material prefix, an optional fiberglass
    ''' texture letter, then a sidelite direct-set or steel-style code. For example, smooth
    ''' fiberglass gives "F:S" followed by the style code.
    ''' </summary>
    Private Function EncodeHingeConfigurationAsSmartCodeWindowSlab( _
                ByVal ow As WeltaRia.Window, _
                Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full) As String
        Dim aOutput As String = ""

        Dim aConfigMode As HingeConfigurationEncodingMode = ConfigMode
        ' An economy door always takes the economy path, even when the caller asked for Full
        ' or SKU. The same override is repeated in the unit type, frame and hardware encoders.
        If isEconomyDoor(ow) Then aConfigMode = HingeConfigurationEncodingMode.Economy

        '----------------------------------------------------------------
        '
        '   DOOR & SIDELITE
        '   Slab Material - Only one question matters.
        '   MATERIAL && TEXTURE
        '       We need to check the material first.
        '       IF steel, we ignore texture
        '       IF Fiberglass, then get the surface texture (smooth, oak, etc.
        '
        'If we're not following the full path - our SKU only - then just pass in basic information
        Select Case aConfigMode
            Case HingeConfigurationEncodingMode.SKU, _
                 HingeConfigurationEncodingMode.Economy
                '"6P" indicates that this WEV will follow an economic path

                aOutput = "6P"

            Case Else
                Dim aisSidelite As Boolean = False
                Dim aSlabMaterial As String
                Dim aFiberglassTexture As String
                Select Case ow.ProductType
                    Case ProductTypes.SideLite
                        aisSidelite = True
                End Select

                aSlabMaterial = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qSLABMATERIAL).ToUpper

                ' -----------------------------------------------------------------------
                ' If this an installed SteelVU, then handle it differently
                ' NO LOOKUP VALUE.
                If aSlabMaterial.Contains("STEEL") Then
                    ' STEEL is tested before FIBER. A material matching neither gives no
                    ' prefix, but style codes are still appended.
                    aOutput = "S:"

                ElseIf aSlabMaterial.Contains("FIBER") Then

                    aOutput = "F:"
                    aFiberglassTexture = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qUNITFIBERGLASSTEXTURE).ToUpper
                    ' An unanswered texture leaves only "F:" and jumps to the label below. The
                    ' direct-set and steel-style codes are still appended after it, so the
                    ' jump skips only the texture letter.
                    If aFiberglassTexture.Contains("UNANSWERED") Then GoTo AfterFiberglassTextureIfStatement
                    ' value will always exist based on BE side logic.
                    If aFiberglassTexture.Contains("SMOOTH") Then
                        aOutput += "S"

                    ElseIf aFiberglassTexture.Contains(" OAK") Then
                        aOutput += "O"

                    ElseIf aFiberglassTexture.Contains("FIR") Then
                        aOutput += "F"

                    ElseIf aFiberglassTexture.Contains("CLIMATEC") Then
                        aOutput += "C"

                    ElseIf aFiberglassTexture.Contains("MAHOGA") Then
                        aOutput += "M"

                    ElseIf aFiberglassTexture.Contains("MASTERGRAIN") Then
                        aOutput += "G"

                    End If
                End If
' Both material branches and the texture jump land here, so sidelite and door style codes are
' added whatever the slab material was.
AfterFiberglassTextureIfStatement:
                ' ----------------------------------------------------------------------
                ' Add any Direct Set Lookup Values for a sidelite.
                If aisSidelite Then

                    Dim aDirectSetSidelite As String = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).ToUpper
                    ' Direct-set answers not listed add nothing to the sidelite code.
                    Select Case aDirectSetSidelite

                        Case "Steel Sidelite".ToUpper
                            Dim aSteelStyle As String = ""

                            ' Lookup 44 and its extra arguments are passed as given. An empty
                            ' result adds nothing.
                            aSteelStyle = EncodeConfigurationAsSmartCode_LookupAttribute(44, _
                                          CSSharedFunctions.GetAnswerBackendName(ow, qgSIDELITEPANEL, qSIDELITESTEELSLAB), _
                                          "", "", "1")

                            If aSteelStyle <> "" Then
                                aOutput += aSteelStyle
                            End If

                        Case "PVC Direct Set".ToUpper
                            aOutput += "DSPFL"

                        Case "Full Lite".ToUpper
                            aOutput += "DSFL"

                        Case "1/2 Lite".ToUpper
                            aOutput += "KP1/2"

                        Case "3/4 Lite".ToUpper
                            aOutput += "KP3/4"

                        Case "53".ToUpper
                            aOutput += "KP53"

                        Case "64".ToUpper
                            aOutput += "KP64"

                        Case "Other".ToUpper
                            aOutput += "KP(X)"

                    End Select

                Else
                    ' Door encoding will be different.
                    Dim aSteelStyle As String = ""

                    ' Doors always try the steel style lookup, whatever the slab material.
                    aSteelStyle = EncodeConfigurationAsSmartCode_LookupAttribute(44, _
                                  CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELSTEELSLAB), _
                                  "", "", "1")

                    If aSteelStyle <> "" Then
                        aOutput += aSteelStyle
                    End If

                End If

        End Select

        Return aOutput
    End Function

    ''' <summary>
    ''' The function is declared without As, so it returns Object. Only SKU and Economy produce
    ''' a value. Full always returns an empty string.
    ''' </summary>
    Private Function EncodeHingeConfigurationAsSmartCodeWindowUnitType( _
        ByVal ow As WeltaRia.Window, _
    Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full)
        Dim aOutput As String = ""

        Dim aConfigMode As HingeConfigurationEncodingMode = ConfigMode
        If isEconomyDoor(ow) Then aConfigMode = HingeConfigurationEncodingMode.Economy

        '----------------------------------------------------------------
        '
        '   DOOR & SIDELITE
        '   UNIT Type - Only need to care about unit type if SKU or Economy Mode - otherwise, forget about answer
        '   
        'If we're not following the full path - our SKU only - then just pass in basic information
        Select Case aConfigMode
            Case HingeConfigurationEncodingMode.SKU, _
            HingeConfigurationEncodingMode.Economy

                Dim aVenting As String = ""
                Dim aSwing As String = ""
                aVenting = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE__OPERATION_VENTING)
                aSwing = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qSWINGORIENTATION)
                ' Each answer contributes only its first letter, uppercased. An empty answer
                ' contributes nothing, so venting "Fixed" with no swing gives "F".
                If aVenting.Length > 0 Then aVenting = aVenting.Substring(0, 1).ToUpper
                If aSwing.Length > 0 Then aSwing = aSwing.Substring(0, 1).ToUpper
                '"Venting + Swing"
                aOutput = aVenting & aSwing

        End Select

        Return aOutput
    End Function

    Private Function EncodeHingeConfigurationAsSmartCodeWindowGrilles( _
        ByVal ow As WeltaRia.Window, _
        Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full) As String
        Dim aOutput As String = ""

        Dim aGrilleAppearance As String = ""
        Dim aGrillePattern As String = ""
        Dim aPaintedGrilleConfiguration As String = ""

        ' Get the two grille-based attributes
        If ow.Grilleapp IsNot Nothing AndAlso ow.Grillepattern IsNot Nothing Then

            ' grille style (bar type) --------------------------------------------------

            Select Case ow.Grilleapp.GAI
                ' Ids not listed here, such as 5 or 9, leave the bar style empty, the same as
                ' 0 and 10.
                Case 0, 10 ' not set; no grille
                    aGrilleAppearance = ""
                Case 1 ' Contoured
                    aGrilleAppearance = "R1"
                Case 2 ' 3/4 inch Georgian
                    aGrilleAppearance = "G1"
                Case 3 ' 1 inch Georgian
                    aGrilleAppearance = "G2"
                Case 4 ' Standard
                    aGrilleAppearance = "S1"
                Case 6 ' French 7/8 inch Radial
                    aGrilleAppearance = "F1"
                Case 7 ' Oval Bar - GBG
                    aGrilleAppearance = "F2"
                Case 8 ' Tulip
                    aGrilleAppearance = "T1"
            End Select

            ' Visibility is applied after mapping, so a hidden bar style always encodes as
            ' empty whatever its GAI value.
            If ow.Grilleapp.Visible = False Then aGrilleAppearance = ""

            ' grille pattern (grid type) --------------------------------------------------

            Select Case ow.Grillepattern.GPI
                Case 0 ' Not set
                    aGrillePattern = ""
                Case 1 ' Standard
                    aGrillePattern = "S"
                Case 2 ' Check Rail
                    aGrillePattern = "C"
                Case 5 ' Modified Vertical
                    aGrillePattern = "V"
                Case 10 ' Special (not used in Viewpoint yet)
                    aGrillePattern = "U"
                Case 11 ' Honeycomb
                    aGrillePattern = "K"
                Case 20 ' Custom grille patterns
                    aGrillePattern = "X"
            End Select

            ' A hidden pattern is cleared the same way. Pattern ids not listed above also give
            ' an empty pattern.
            If ow.Grillepattern.Visible = False Then aGrillePattern = ""

        End If
        '
        '   This logic below will over write all previous logic.
        '
        '   NME Grilles essentially they don't have the 5 code.
        '   The BAR style is used as the code.
        '
        '   Vivius does not have the GRID Code. So it is really only a BAR code.
        '
        '   None is the string of "" as NONE Value is "No Grille"; value is ZERO which empty string.
        '       Do not want to verify no grille
        '
        Dim aShortBarCodeValue As String = ""
        Dim aDetailedGrilleCodeValue As String = ""

        ' Economy mode emits bar and pattern only when both are known. Otherwise only the
        ' leading dash from the return is left. SKU and Full both take the branch below.
        If ConfigMode = HingeConfigurationEncodingMode.Economy Then

            If (aGrillePattern <> "") And (aGrilleAppearance <> "") Then
                aOutput = aGrilleAppearance & "-" & aGrillePattern
            End If

        Else
            ' First, Handle the Paint stuff
            Dim aPainted As Boolean = False
            If CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Paint Grilles").ToUpper = "YES" Then
                aPainted = True

                aPaintedGrilleConfiguration = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted grill configuration").ToUpper
                Select Case aPaintedGrilleConfiguration
                    Case "Painted Exterior Side Only".ToUpper
                        ' An exterior-only paint puts the exterior code first and W second.
                        ' Interior-only puts W first. This case joins exterior then interior.
                        aDetailedGrilleCodeValue = EncodeHingeConfigurationAsSmartCodePaintFormater(CSSharedFunctions.GetGrilleAnswerBackendName(ow, qCOLORFINISH__EXTERIOR_COLOR)) & "W"

                    Case "Painted Interior Side Only".ToUpper
                        aDetailedGrilleCodeValue = "W" & EncodeHingeConfigurationAsSmartCodePaintFormater(CSSharedFunctions.GetGrilleAnswerBackendName(ow, qCOLORFINISH__INTERIOR_COLOR))

                    Case "Painted Interior and Exterior".ToUpper
                        aDetailedGrilleCodeValue = EncodeHingeConfigurationAsSmartCodePaintFormater(CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Painted Color"))
                        ' The same colour is written twice for both sides, e.g. "IRON" becomes
                        ' "IRONIRON".
                        aDetailedGrilleCodeValue = aDetailedGrilleCodeValue & aDetailedGrilleCodeValue

                    Case "Painted Exterior And Interior Different Colors".ToUpper
                        aDetailedGrilleCodeValue = EncodeHingeConfigurationAsSmartCodePaintFormater(CSSharedFunctions.GetGrilleAnswerBackendName(ow, qCOLORFINISH__EXTERIOR_COLOR))
                        aDetailedGrilleCodeValue = aDetailedGrilleCodeValue & EncodeHingeConfigurationAsSmartCodePaintFormater(CSSharedFunctions.GetGrilleAnswerBackendName(ow, qCOLORFINISH__INTERIOR_COLOR))
                End Select

            End If

            Dim aGrilleColor As String = CSSharedFunctions.GetGrilleAnswerBackendName(ow, "Grille Color").ToUpper
            ' Colours other than these three leave the slot empty, giving "G1--S".
            Select Case aGrilleColor
                Case "WHITE"
                    aShortBarCodeValue = "WW"

                Case "BRASS"
                    aShortBarCodeValue = "BB"

                Case "PEWTER"
                    aShortBarCodeValue = "PP"

            End Select

            If aPainted = True Then
                ' The layout is bar, colour, pattern, e.g. "G1-WW-S" when unpainted. When
                ' painted, the colour slot holds the paint codes instead of the short bar
                ' colour.
                aOutput = aGrilleAppearance & "-" & aDetailedGrilleCodeValue & "-" & aGrillePattern
            Else
                aOutput = aGrilleAppearance & "-" & aShortBarCodeValue & "-" & aGrillePattern
            End If

        End If


        ' The leading dash is always added, so callers can append this directly. With no
        ' grille data, Economy gives "-" and the other modes give "--" plus the bar colour
        ' code, e.g. "--WW-".
        Return "-" & aOutput
    End Function

    Private Function EncodeHingeConfigurationAsSmartCodePaintFormater(ByVal aPaintAnswer As String) As String
        Dim aOutput As String = ""

        ' MATCH is tested before REPRODUCTION, so a value containing both words gives MATCH.
        ' Both checks ignore case.
        If aPaintAnswer.ToUpper.Contains("MATCH") Then
            aOutput = "MATCH"

        ElseIf aPaintAnswer.ToUpper.Contains("REPRODUCTION") Then
            aOutput = "REPR"
        Else
            Dim aFoundLocation As Integer = -1
            ' The search for a space starts at index 2, so a space in the first two characters
            ' never ends the code. A value shorter than 2 characters, or with no later space,
            ' gives "?".
            If aPaintAnswer.Length >= 2 Then aFoundLocation = aPaintAnswer.IndexOf(" ", 2)

            If aFoundLocation > 0 Then
                ' The code is the text up to that space, with spaces and dashes removed and
                ' uppercased. For example, "Off-White Linen" becomes "OFFWHITE", and "A B
                ' Grey" becomes "AB".
                aOutput = aPaintAnswer.Substring(0, aFoundLocation)
                aOutput = aOutput.Replace(" ", "")
                ' Remove any dash
                aOutput = aOutput.Replace("-", "")
                aOutput = aOutput.ToUpper
            Else
                aOutput = "?"
            End If
        End If

        Return aOutput
    End Function

    ''' <summary>
    ''' Only SKU and Economy produce frame data. Full returns an empty string. The segments are
    ''' joined without separators, e.g. materials V and W, jamb 4.5625 and sill 1.25 give
    ''' "VWJ:4.5625S:1.25", plus "M:" and the lookup value when that lookup is not empty.
    ''' </summary>
    Private Function EncodeHingeConfigurationAsSmartCodeDoorFrame( _
            ByVal ow As WeltaRia.Window, _
            Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full) As String
        Dim aOutput As String = ""

        Dim aConfigMode As HingeConfigurationEncodingMode = ConfigMode
        If isEconomyDoor(ow) Then aConfigMode = HingeConfigurationEncodingMode.Economy

        '----------------------------------------------------------------
        '
        '  DOOR
        '   FRAME INFORMATION
        '       Remove all information for Economic: Material & Jamb & Brickmould & Sill
        '
        '   FRAME INFORMATION - Only used in Full
        '   Frame Information - Jamb, Brickmould & Sill
        '       Order does not matter.
        '   
        'If we're not following the full path - our SKU only - then just pass in basic information
        Select Case aConfigMode
            Case HingeConfigurationEncodingMode.SKU, _
                HingeConfigurationEncodingMode.Economy
                Dim aFrameMaterial_Exterior As String = ""
                Dim aFrameMaterial_Interior As String = ""
                Dim aFrameProfile As String = ""
                Dim aFrameBrickmould As String = ""
                Dim aFrameSill As String = ""

                aFrameMaterial_Exterior = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__EXTERIOR_FRAME_MATERIAL).ToUpper
                aFrameMaterial_Interior = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__INTERIOR_FRAME_MATERIAL).ToUpper
                If aFrameMaterial_Exterior.Length > 0 Then aOutput += aFrameMaterial_Exterior.ToUpper.Substring(0, 1)
                If aFrameMaterial_Interior.Length > 0 Then aOutput += aFrameMaterial_Interior.ToUpper.Substring(0, 1)

                aFrameProfile = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__JAMB_WIDTH)

                ' A jamb answer containing OTHER uses the custom overall width instead of the
                ' listed jamb value.
                If aFrameProfile.ToUpper.Contains("OTHER") Then
                    Dim aTmp As String = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__CUSTOM_JAMB_OVERALL_WIDTH).ToString
                    aOutput += "J:" & aTmp
                Else
                    ' Float ToString uses the current culture, so the decimal separator can
                    ' differ between machines.
                    aOutput += "J:" & CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__JAMB_WIDTH).ToString

                End If

                aFrameSill = CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__SILL_DEPTH)
                ' The sill segment is written only when a sill answer exists. The jamb segment
                ' is always written, even when empty.
                If aFrameSill.Length > 0 Then
                    aOutput += "S:" & CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__SILL_DEPTH).ToString

                End If
                Dim aBrickMouldNailFinDimension As String = ""
                aBrickMouldNailFinDimension = EncodeConfigurationAsSmartCode_LookupAttribute(548, _
                                                    qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN, _
                                                    CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN), _
                                                    "123")

                If aBrickMouldNailFinDimension.Length > 0 Then
                    aOutput += "M:" & aBrickMouldNailFinDimension
                End If

        End Select

        Return aOutput
    End Function

    ''' <summary>
    ''' SKU and Economy both give "B:" plus the bore lookup value, and only when that value is
    ''' not empty. Full always returns an empty string.
    ''' </summary>
    Private Function EncodeHingeConfigurationAsSmartCodeDoorHardware( _
        ByVal ow As WeltaRia.Window, _
        Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full) As String
        Dim aOutput As String = ""

        Dim aConfigMode As HingeConfigurationEncodingMode = ConfigMode
        If isEconomyDoor(ow) Then aConfigMode = HingeConfigurationEncodingMode.Economy

        '----------------------------------------------------------------
        '
        '  DOOR
        '   FRAME BORE
        '
        '   Let SKU generation solve 
        '
        '   Bore Requirements (Sidelite and Door)
        '       Add to show differences in products
        '

        'If we're not following the full path - our SKU only - then just pass in basic information
        Select Case aConfigMode
            Case HingeConfigurationEncodingMode.SKU


                Dim aBoreForUOM As String = ""
                aBoreForUOM = EncodeConfigurationAsSmartCode_LookupAttribute(548, _
                                    qgHARDWARE, qHARDWARE__BORE_REQUIREMENTS, _
                                    CSSharedFunctions.GetAnswerBackendName(ow, qgHARDWARE, qHARDWARE__BORE_REQUIREMENTS), _
                                    "123")

                If aBoreForUOM.Length > 0 Then
                    aOutput += "B:" & aBoreForUOM
                End If
            Case HingeConfigurationEncodingMode.Economy
                Dim aBoreForUOM As String = ""
                aBoreForUOM = EncodeConfigurationAsSmartCode_LookupAttribute(548, _
                                    qgHARDWARE, qHARDWARE__BORE_REQUIREMENTS, _
                                    CSSharedFunctions.GetAnswerBackendName(ow, qgHARDWARE, qHARDWARE__BORE_REQUIREMENTS), _
                                    "123")

                If aBoreForUOM.Length > 0 Then
                    aOutput += "B:" & aBoreForUOM
                End If
        End Select

        Return aOutput
    End Function

    ''' <summary>
    ''' This gives "width|height" from the call size display names. For example, 3'-0" and 6'-8
    ''' 1/2" give "3-0|6-8". A missing dimension leaves its side empty.
    ''' </summary>
    Private Function EncodeHingeConfigurationAsSmartCodeDoorDimensions( _
        ByVal ow As WeltaRia.Window, _
        Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full) As String

        Dim aOutput As String = ""

        Dim aWidth As String
        Dim aHeight As String

        aWidth = ""
        aHeight = ""
        aOutput = ""

        If ow.Dimensions("Call Width") IsNot Nothing AndAlso ow.Dimensions("Call Width").CurrentAnswer IsNot Nothing Then aWidth = ow.Dimensions("Call Width").CurrentAnswer.DisplayName
        If ow.Dimensions("Call Height") IsNot Nothing AndAlso ow.Dimensions("Call Height").CurrentAnswer IsNot Nothing Then aHeight = ow.Dimensions("Call Height").CurrentAnswer.DisplayName
        ' Inch and foot marks are stripped before the fraction is cut.
        aWidth = aWidth.Replace("""", "").Replace("'", "")
        aHeight = aHeight.Replace("""", "").Replace("'", "")

        ' Need to get just the answer rounded to the closest 32nd.
        '   10'-1 1/32 TO 10'-1
        If aWidth.IndexOf(" ") > 0 Then
            ' Everything from the first space on is dropped, so any fractional inches are
            ' discarded. A space at index 0 is not treated as a cut point.
            aWidth = aWidth.Substring(0, aWidth.IndexOf(" "))
        End If

        If aHeight.IndexOf(" ") > 0 Then
            aHeight = aHeight.Substring(0, aHeight.IndexOf(" "))
        End If

        aOutput = aWidth & "|" & aHeight

        ' Check for spaces. If a space is found, lets get rid of it.
        ' This will set the Item as "WW H" instead of "_WW_H"
        aOutput = aOutput.Replace(" ", "")

        Return aOutput
    End Function
    Private Function EncodeHingeConfigurationAsSmartCodeColorDefinition(ByVal oCommon As VSACommon, Optional ByVal ConfigMode As HingeConfigurationEncodingMode = HingeConfigurationEncodingMode.Full) As String
        Dim aOutput As String = ""

        Return aOutput
    End Function

#End Region


End Class
