' Builds a product line's panel and glass description text from a window's dimensions and question
' answers, in English or French. The single function works in three stages: it fixes a size
' prefix, picks the question group for the product type, then walks that group's visible answered
' questions. Glass details accumulate in one string, while slab, texture and moulding details
' accumulate in a separate panel-specs string. The description mode decides which pieces are
' printed. At the end it joins size, panel specs and glass text, and appends a kick panel for
' sidelites.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia


Partial Public Class Description
    Inherits GeneratedScript_Description

    ''' <summary>
    ''' Returns an empty string when the "Panel Needed" answer says no panel. GlassOnly mode returns
    ''' only the glass text, without size or panel specs. Every other mode returns size, then panel
    ''' specs, then glass text. Lookups that throw inside the question handlers are swallowed, so a
    ''' missing question drops its piece rather than failing the whole description.
    ''' </summary>
    Private Function GenerateDescription_GlassAndDoorPanel(ByVal oW As Window, Optional ByVal DescriptionMode As HingeDescriptionType = HingeDescriptionType.CompleteUnit) As String

        ' Collects the glass and general answer text, with separators inserted before each new
        ' piece; it ends up last in the returned string.
        Dim sTemp As String = ""
        Dim Size As String = ""
        ' Turned off for product types that have no panel group, which skips the whole question
        ' walk.
        Dim PrintPanel As Boolean = True
        Dim PanelSpecs As String = ""
        ' Holds only the text of the last non-1 glass quantity seen; it is appended once, after
        ' the loop, so it always sits at the end of the glass text.
        Dim QuantityString As String = ""
        ' Cleared only by the "Panel Needed" handler, and only outside the GlassOnly and
        ' GlassMouldingOnly modes; once False the function returns "".
        Dim PanelNeeded As Boolean = True
        ' Slab, texture and moulding-installation text; each piece is stored with a leading space
        ' so it can follow Size directly.
        Dim DoorPanelSpecs As String = ""

        ' Free-text executive panel description, captured from the visible question even when it
        ' has no answer, and appended to the panel specs at the end.
        Dim ExecutivePanelDescription As String = ""
        Dim FiberglassSlabManufacturer As String = ""

        ' Default size is the display name of the "Call Width" answer; SlabOnly mode and the
        ' frame-width fallback below may replace it.
        If oW.Dimensions IsNot Nothing AndAlso oW.Dimensions("Call Width") IsNot Nothing AndAlso oW.Dimensions("Call Width").CurrentAnswer IsNot Nothing Then
            Size = oW.Dimensions("Call Width").CurrentAnswer.DisplayName
        End If


        ' SlabOnly mode describes the slab itself, as panel width X panel height followed by the
        ' slab material, replacing the call width.
        If DescriptionMode = HingeDescriptionType.SlabOnly Then
            If Not oW.Dimensions Is Nothing Then
                If Not oW.Dimensions("Panel Width") Is Nothing Then
                    ' A zero width is skipped, so Size keeps the call width; if the height is
                    ' non-zero, " X height" is still appended to it.
                    If oW.Dimensions("Panel Width").Value <> 0 Then
                        ' Mod 1 yields the fractional part, which converts to True when non-zero.
                        ' For example, 32.5 takes the fraction path, while 32 prints as "32".
                        If (oW.Dimensions("Panel Width").Value) Mod 1 Then
                            ' Val only recognises a period as the decimal point, so a comma from a
                            ' culture-specific ToString is replaced first; a value formatted as
                            ' "32,5" becomes 32.5.
                            Size = dec2frac(CSng(Val(oW.Dimensions("Panel Width").Value.ToString.Replace(",", "."))), 6)
                        Else
                            Size = oW.Dimensions("Panel Width").Value.ToString
                        End If
                        ' Appends an inch mark (a double-quote character), giving for example 32"
                        ' X 80".
                        Size = Size & """"
                    End If
                End If
                If Not oW.Dimensions("Panel Height") Is Nothing Then
                    If oW.Dimensions("Panel Height").Value <> 0 Then
                        Dim x As String = ""
                        If (oW.Dimensions("Panel Height").Value) Mod 1 Then
                            x = dec2frac(CSng(Val(oW.Dimensions("Panel Height").Value.ToString.Replace(",", "."))), 6)
                        Else
                            x = oW.Dimensions("Panel Height").Value.ToString
                        End If
                        x = x & """"
                        Size = Size & " X " & x
                    End If
                End If
            End If

            Dim SlabMaterial As String = ""
            ' The slab material is appended after the dimensions, separated by a space; under
            ' French it is passed through the answer translator.
            If Not oW.QuestionGroups(qgUNITTYPE) Is Nothing Then
                If Not oW.QuestionGroups(qgUNITTYPE).Questions("Slab Material") Is Nothing Then
                    If Not oW.QuestionGroups(qgUNITTYPE).Questions("Slab Material").CurrentAnswer Is Nothing Then
                        SlabMaterial = ""
                        If Me.TranslateTo = DescriptionLanguage.French Then
                            SlabMaterial = TranslateValuetoFrench_Answer(oW.QuestionGroups(qgUNITTYPE).Questions("Slab Material").CurrentAnswer.DisplayName)
                        Else
                            SlabMaterial = oW.QuestionGroups(qgUNITTYPE).Questions("Slab Material").CurrentAnswer.DisplayName
                        End If

                        Size = Size & " " & SlabMaterial
                    End If
                End If
            End If

        End If

        ' To Allow Custom frame Width Single Read Door must have this.
        If Size.Replace(" ", "") = "" AndAlso Not oW.Dimensions Is Nothing Then

            ' Runs only when no size was found above; it prints "Custom" followed by the frame
            ' width rounded to the nearest 0.015625 (1/64).
            If Not oW.Dimensions("Frame Width") Is Nothing Then
                If Me.TranslateTo = DescriptionLanguage.French Then
                    Size = "Sur mesure "
                Else

                    Size = "Custom "
                End If

                Size = Size & ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(oW.Dimensions("Frame Width").Value, 0.015625F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) & """"

            End If

        End If


        Dim PanelQG As String = ""
        Dim FiberglassSlabManufacturerBackendName As String = ""
        ' Maps the product type to the question group that holds its panel answers, and to the
        ' backend name of that group's fiberglass manufacturer question. Garage clears Size, which
        ' later also suppresses the panel specs.
        Select Case oW.ProductType
            Case ProductTypes.Door, ProductTypes.BifoldDoor, ProductTypes.TrifoldDoor, ProductTypes.BypassDoor, ProductTypes.EntryDoor
                PanelQG = "Door Panel"
                FiberglassSlabManufacturerBackendName = qDOORPANEL_FIBERGLASSSLAB_MANUFACTURER
            Case ProductTypes.SideLite
                PanelQG = "Sidelite Panel"
                FiberglassSlabManufacturerBackendName = qSIDELITEFIBERGLASSSLAB_MANUFACTURER
            Case ProductTypes.Garage
                Size = ""
                PanelQG = "Door Panel"
                FiberglassSlabManufacturerBackendName = qDOORPANEL_FIBERGLASSSLAB_MANUFACTURER
            Case Else
                PrintPanel = False
        End Select

        ' SeriesID 20 always uses the "Door Panel" group and prints, whatever the product type.
        If oW.SeriesID = 20 Then
            PanelQG = "Door Panel"
            PrintPanel = True
        End If


        If PrintPanel Then
            Dim PanelWidth As String = ""


            ' A missing group leaves all the glass and panel text empty; Size is still returned.
            If Not oW.QuestionGroups(PanelQG) Is Nothing Then


                'Added new logic for 20 Series MLD Glass size needs to be added to the description. 
                If oW.SeriesID = 20 Then

                    ' Frame width x height is built here for SeriesID 20 and later used by the
                    ' glazing-type handler. If a dimension lookup throws, PanelWidth keeps
                    ' whatever text was built before the failure.
                    Try
                        If Me.TranslateTo = DescriptionLanguage.French Then
                            PanelWidth = "Sur mesure "
                        Else

                            PanelWidth = "Custom "
                        End If

                        PanelWidth = PanelWidth & dec2frac(oW.Dimensions("Frame Width").Value, 6) & """"
                        PanelWidth = PanelWidth & " x "
                        PanelWidth = PanelWidth & dec2frac(oW.Dimensions("Frame Height").Value, 6) & """"

                    Catch ex As Exception
                        'Do nothing,.. keep going
                    End Try


                End If

                ' The order of the questions in the group sets the order of their text in the
                ' description.
                For Each oQuestion As Question In oW.QuestionGroups(PanelQG).Questions

                    ' Hidden questions contribute nothing, not even the executive panel text.
                    If Not oQuestion Is Nothing AndAlso oQuestion.Visible Then

                        Select Case oQuestion.BackendName
                            Case "Sidelite Custom Executive Panel", "Custom Executive Panel"
                                ExecutivePanelDescription = oQuestion.CurrentStringValue
                        End Select

                        'This is to Get the question Info for the Slab
                        If Not oQuestion.CurrentAnswer Is Nothing Then
                            Dim AnswerBackendName As String = ""
                            Dim QType As String
                            Dim Stuff As String

                            AnswerBackendName = ""
                            ' Uppercased only for the "UNANSWERED" check further down; the
                            ' original backend name is still passed to the formatter.
                            AnswerBackendName = oQuestion.CurrentAnswer.BackendName.ToUpper

                            Stuff = oQuestion.CurrentAnswer.StringValue
                            QType = oQuestion.DisplayName

                            Select Case oQuestion.BackendName

                                ' A "Custom" glass size appends "Custom Size W x H" from the
                                ' group's custom width and height questions; any other answer is
                                ' left to the general pass.
                                Case qDOORPANELGLASSSIZE, qSIDELITEGLASSSIZE
                                    Try
                                        If oQuestion.CurrentAnswer.BackendName = "Custom" Then
                                            If Me.TranslateTo = DescriptionLanguage.French Then
                                                PanelSpecs = "Taille Sur mesure "
                                            Else

                                                PanelSpecs = "Custom Size "
                                            End If
                                            If PanelQG = "Sidelite Panel" Then
                                                PanelSpecs &= oW.QuestionGroups(PanelQG).Questions("Sidelite Custom Glass Size").CurrentFloatValue & " x " & oW.QuestionGroups(PanelQG).Questions("Sidelite Custom Glass Height").CurrentFloatValue
                                            Else
                                                PanelSpecs &= oW.QuestionGroups(PanelQG).Questions("Custom Door Glass Size").CurrentFloatValue & " x " & oW.QuestionGroups(PanelQG).Questions("Custom Door Glass Height").CurrentFloatValue
                                            End If
                                            If sTemp.Length > 0 Then sTemp &= " "
                                            sTemp &= PanelSpecs

                                        End If
                                    Catch ex As Exception
                                        'Do Nothing
                                    End Try

                                Case "Glass Quantity", "Sidelite Glass Quantity"
                                    Try
                                        ' A non-numeric backend name makes CDbl throw, and the
                                        ' throw is swallowed; a quantity of 1 is not printed. For
                                        ' example, backend "2" yields ", Glass quantity = 2".
                                        If CDbl(oQuestion.CurrentAnswer.BackendName) <> 1 Then
                                            If Me.TranslateTo = DescriptionLanguage.French Then
                                                QuantityString = ", Quantité de verres = " + oQuestion.CurrentAnswer.DisplayName
                                            Else

                                                QuantityString = ", Glass quantity = " + oQuestion.CurrentAnswer.DisplayName
                                            End If
                                        End If

                                    Catch ex As Exception
                                        'Do nothing
                                    End Try

                                Case "Standard Glazing Type", "Sidelite Standard Glazing Type"
                                    Try
                                        ' For a custom-glass answer, the free-text description
                                        ' from the matching custom question is appended to the
                                        ' glass text.
                                        If oQuestion.CurrentAnswer.BackendName = "Custom Door Glass" Or _
                                            oQuestion.CurrentAnswer.BackendName = "Custom Sidelite Glass " Then
                                            Dim CustomDoorGlass As String = ""
                                            If PanelQG = "Sidelite Panel" Then
                                                CustomDoorGlass = oW.QuestionGroups(PanelQG).Questions("Custom Sidelite Glass Description").CurrentStringValue
                                            Else
                                                CustomDoorGlass = oW.QuestionGroups(PanelQG).Questions("Custom Glass Description").CurrentStringValue
                                            End If

                                            If sTemp.Length > 0 Then sTemp &= " "
                                            ' In GlassMouldingOnly mode the separator is still
                                            ' added but the custom text is not; the separator
                                            ' clean-up after the loop collapses doubled ", "
                                            ' pairs.
                                            If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                                sTemp &= CustomDoorGlass

                                            End If
                                        End If

                                        'Added new logic for 20 Series MLD Glass size needs to be added to the 
                                        'description only if size section question is not visible.
                                        If oW.SeriesID = 20 Then
                                            ' For SeriesID 20 the frame-based size from above is
                                            ' printed only when the door glass size question is
                                            ' hidden, so the size never appears twice.
                                            If Not oW.QuestionGroups("Door Panel").Questions(qDOORPANELGLASSSIZE).Visible Then
                                                If sTemp.Length > 0 Then sTemp &= " "
                                                sTemp &= PanelWidth
                                            End If
                                        End If

                                    Catch ex As Exception
                                        'Do nothing
                                    End Try

                                Case "Panel Needed", "Sidelite Panel Needed"
                                    Try
                                        ' Neither glass mode clears PanelNeeded; Exit Try leaves
                                        ' the handler at once in GlassMouldingOnly mode.
                                        If DescriptionMode <> HingeDescriptionType.GlassOnly Then
                                            'additional check added for Sidelite Panel Needed.
                                            'if sidelite Panel needed is defined as Panel Not Needed 
                                            If DescriptionMode = HingeDescriptionType.GlassMouldingOnly Then
                                                Exit Try
                                            End If
                                            If PanelQG = "Sidelite Panel" Then
                                                ' Sidelites use the answer "Panel Not Needed" and
                                                ' doors use "None"; either makes the whole function
                                                ' return "".
                                                If oW.QuestionGroups(PanelQG).Questions("Sidelite Panel Needed").CurrentAnswerBackendName = "Panel Not Needed" Then
                                                    PanelNeeded = False
                                                End If
                                            ElseIf oW.QuestionGroups(PanelQG).Questions("Panel Needed").CurrentAnswerBackendName = "None" Then
                                                PanelNeeded = False
                                            End If
                                        End If 'DescriptionMode
                                    Catch ex As Exception
                                        'Do nothing
                                    End Try



                            End Select

                            'If AnswerBackendName Is nothing.. we don't need it 
                            Select Case AnswerBackendName
                                Case "UNANSWERED"
                                    ' Unanswered questions skip both formatting and appending,
                                    ' though the special-case handlers above have already run for
                                    ' them.
                                    Continue For
                            End Select

                            ' QType and Stuff are used after this call as the label and value to
                            ' print.
                            GenerateDescription_QuestionFormatter(PanelQG, oQuestion.BackendName, QType, Stuff, oQuestion.CurrentAnswer.BackendName)

                            ' The separator is chosen before the text: none for slab questions,
                            ' because their text goes to DoorPanelSpecs; a space for glass, size,
                            ' strength and glazing questions; ", " for everything else. For
                            ' example, "Clear" followed by a grid answer becomes "Clear, grid
                            ' answer".
                            If Stuff <> "" Then
                                Select Case oQuestion.BackendName
                                    Case qDOORPANELSTEELSLABSTYLE, qSIDELITESTEELSTYLESLAB, _
                                         qDOORPANELFIBERGLASSSLAB, qSIDELITEFIBERGLASSSLAB, _
                                         qDOORPANELFIBERGLASSSLABTEXTURE, qSIDELITEFIBERGLASSSLABTEXTURE
                                        'Do nothing
                                    Case qDOORPANELGLASSCAMING, qDOORPANELGLASSSIZE, _
                                         qSIDELITEGLASSCAMING, qSIDELITEGLASSSIZE, _
                                         qDOORPANELGLASSNOVATECH, qDOORPANELGLASSSPECIALTY, _
                                         qDOORPANELGLASSTRIMLITE, qDOORPANELGLASSVERRESELECT, _
                                         qDOORPANELGLASSVITREART, qSIDELITEGLASSNOVATECH, _
                                         qSIDELITEGLASSSPECIALTY, qSIDELITEGLASSTRIMLITE, _
                                         qSIDELITEGLASSVERRESELECT, qSIDELITEGLASSVITREART, _
                                         qDOORPANELENERGETICGLASS, qSIDELITEENERGETICGLASS, _
                                         qDOORPANELGLASSODL, qSIDELITEGLASSODL
                                        If sTemp.Length > 0 Then sTemp &= " "
                                    Case "Standard Glass Strength", "Standard Glazing Type", _
                                         "Sidelite Standard Glazing Type", "Sidelite Standard Glass Strength"
                                        If sTemp.Length > 0 Then sTemp &= " "
                                    Case Else
                                        If sTemp.Length > 0 Then sTemp &= ", "
                                End Select
                                'MERGE Code Improvement:
                                Select Case oQuestion.BackendName
                                    ' Removes the energetic-glass answer text from the decorative
                                    ' glass text so that it is not printed twice. One trailing
                                    ' space is trimmed from each string first, so energetic "Low-E
                                    ' " with Stuff "Oval Low-E" leaves "Oval".
                                    Case qDOORPANELGLASSNOVATECH, qDOORPANELGLASSSPECIALTY, _
                                         qDOORPANELGLASSTRIMLITE, qDOORPANELGLASSVERRESELECT, _
                                         qDOORPANELGLASSVITREART
                                        If Not oW.QuestionGroups(PanelQG).Questions(qDOORPANELENERGETICGLASS) Is Nothing Then
                                            If Not oW.QuestionGroups(PanelQG).Questions(qDOORPANELENERGETICGLASS).CurrentAnswer Is Nothing Then
                                                Dim DPEnergeticGlass As String = ""
                                                DPEnergeticGlass = ""
                                                DPEnergeticGlass = oW.QuestionGroups(PanelQG).Questions(qDOORPANELENERGETICGLASS).CurrentAnswer.DisplayName
                                                If DPEnergeticGlass.EndsWith(" ") Then
                                                    DPEnergeticGlass = DPEnergeticGlass.Substring(0, DPEnergeticGlass.Length - 1)
                                                End If
                                                If Stuff.Contains(DPEnergeticGlass) Then
                                                    ' An empty energetic name is skipped, because
                                                    ' Replace throws on an empty search string.
                                                    If DPEnergeticGlass <> "" Then
                                                        Stuff = Stuff.Replace(DPEnergeticGlass, "")
                                                    End If
                                                    If Stuff.EndsWith(" ") Then
                                                        Stuff = Stuff.Substring(0, Stuff.Length - 1)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                sTemp &= TranslateValuetoFrench_Answer(Stuff)
                                            Else
                                                sTemp &= (Stuff)
                                            End If

                                        End If
                                    ' Same de-duplication for the sidelite glass questions, using
                                    ' the sidelite energetic glass answer.
                                    Case qSIDELITEGLASSNOVATECH, qSIDELITEGLASSSPECIALTY, _
                                         qSIDELITEGLASSTRIMLITE, qSIDELITEGLASSVERRESELECT, _
                                         qSIDELITEGLASSVITREART
                                        If Not oW.QuestionGroups(PanelQG).Questions(qSIDELITEENERGETICGLASS) Is Nothing Then
                                            If Not oW.QuestionGroups(PanelQG).Questions(qSIDELITEENERGETICGLASS).CurrentAnswer Is Nothing Then
                                                Dim SPEnergeticGlass As String = ""
                                                SPEnergeticGlass = ""
                                                SPEnergeticGlass = oW.QuestionGroups(PanelQG).Questions(qSIDELITEENERGETICGLASS).CurrentAnswer.DisplayName
                                                If SPEnergeticGlass.EndsWith(" ") Then
                                                    SPEnergeticGlass = SPEnergeticGlass.Substring(0, SPEnergeticGlass.Length - 1)
                                                End If
                                                If Stuff.Contains(SPEnergeticGlass) Then

                                                    If SPEnergeticGlass <> "" Then
                                                        Stuff = Stuff.Replace(SPEnergeticGlass, "")
                                                    End If
                                                    If Stuff.EndsWith(" ") Then
                                                        Stuff = Stuff.Substring(0, Stuff.Length - 1)
                                                    End If
                                                End If
                                            End If
                                        End If

                                        If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                sTemp &= TranslateValuetoFrench_Answer(Stuff)
                                            Else
                                                sTemp &= (Stuff)
                                            End If
                                        End If
                                    ' The steel and fiberglass slab answers replace DoorPanelSpecs
                                    ' rather than append to it, so a slab question must come
                                    ' before texture, noble or moulding questions, or their text
                                    ' is lost.
                                    Case qDOORPANELSTEELSLABSTYLE, qSIDELITESTEELSTYLESLAB
                                        If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                DoorPanelSpecs = " " & TranslateValuetoFrench_Answer(Stuff)
                                            Else
                                                DoorPanelSpecs = " " & Stuff
                                            End If
                                        End If
                                    Case qDOORPANELFIBERGLASSSLAB, qSIDELITEFIBERGLASSSLAB
                                        If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                DoorPanelSpecs = " " & TranslateValuetoFrench_Answer(Stuff)
                                            Else
                                                DoorPanelSpecs = " " & Stuff
                                            End If
                                            Try
                                                ' When the manufacturer's backend name contains the
                                                ' literal checked below, that brand word is put in
                                                ' front of the slab text; lookup failures are
                                                ' ignored.
                                                FiberglassSlabManufacturer = CSSharedFunctions.GetAnswerBackendName(oW, PanelQG, FiberglassSlabManufacturerBackendName).ToUpper()
                                                If FiberglassSlabManufacturer.Contains("MASTERGRAIN") Then
                                                    DoorPanelSpecs = " Mastergrain" & DoorPanelSpecs
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    ' Texture, noble/executive panel and moulding-installation
                                    ' answers append to DoorPanelSpecs, after the slab.
                                    Case qDOORPANELFIBERGLASSSLABTEXTURE, qSIDELITEFIBERGLASSSLABTEXTURE
                                        If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                DoorPanelSpecs = DoorPanelSpecs & " " & TranslateValuetoFrench_Answer(Stuff)
                                            Else
                                                DoorPanelSpecs = DoorPanelSpecs & " " & Stuff
                                            End If
                                        End If
                                    Case qDOORPANELNOBLEPANEL, qSIDELITEEXECUTIVEPANEL
                                        If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                DoorPanelSpecs = DoorPanelSpecs & " " & TranslateValuetoFrench_Answer(Stuff)
                                            Else
                                                DoorPanelSpecs = DoorPanelSpecs & " " & Stuff
                                            End If
                                        End If
                                    Case "Dynastie Moulding Installation", "Sidelite Dynastie Moulding Installation Option"
                                        If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                DoorPanelSpecs = DoorPanelSpecs & " " & TranslateValuetoFrench_Answer(Stuff)
                                            Else
                                                DoorPanelSpecs = DoorPanelSpecs & " " & Stuff
                                            End If
                                        End If

                                    ' Prestige moulding prints in every mode, as "question label =
                                    ' answer".
                                    Case "Prestige Moulding Style", "Sidelite Prestige Moulding Style"
                                        If TranslateTo = DescriptionLanguage.French Then
                                            sTemp = sTemp & TranslateValuetoFrench_Question(QType) & " = " & TranslateValuetoFrench_Answer(Stuff)
                                        Else
                                            sTemp = sTemp & QType & " = " & Stuff
                                        End If

                                    Case "Panel Needed", "Sidelite Panel Needed"
                                        If TranslateTo = DescriptionLanguage.French Then
                                            sTemp = sTemp & TranslateValuetoFrench_Answer(Stuff)
                                        Else
                                            sTemp = sTemp & Stuff
                                        End If

                                    ' Prints the question's label, not its answer, and only when
                                    ' the answer is YES in any letter case.
                                    Case "ReinforcementBar"
                                        If DescriptionMode <> HingeDescriptionType.GlassMouldingOnly Then
                                            If Stuff.ToUpper = "YES" Then
                                                If TranslateTo = DescriptionLanguage.French Then
                                                    sTemp &= TranslateValuetoFrench_Question(QType)
                                                Else
                                                    sTemp &= QType
                                                End If
                                            End If
                                        End If
                                    ' In GlassMouldingOnly mode only the moulding and glass size
                                    ' answers get through; in other modes every remaining answer
                                    ' is appended.
                                    Case Else
                                        If DescriptionMode = HingeDescriptionType.GlassMouldingOnly Then
                                            If oQuestion.BackendName = qDOORPANELGLASSMOULDING Or oQuestion.BackendName = qDOORPANELGLASSSIZE Or oQuestion.BackendName = qSIDELITEGLASSSIZE Then
                                                If TranslateTo = DescriptionLanguage.French Then
                                                    sTemp = sTemp & TranslateValuetoFrench_Answer(Stuff)
                                                Else
                                                    sTemp = sTemp & Stuff
                                                End If
                                            End If
                                        Else
                                            If TranslateTo = DescriptionLanguage.French Then
                                                sTemp = sTemp & TranslateValuetoFrench_Answer(Stuff)
                                            Else
                                                sTemp = sTemp & Stuff
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    End If

                Next
            End If
        End If

        ' Quantity text begins with ", " so that it follows the last glass piece.
        sTemp = sTemp & QuantityString
        If DescriptionMode = HingeDescriptionType.GlassMouldingOnly Then
            ' Separators added for questions whose text was suppressed in this mode can stack up;
            ' the loop repeats until none are left. For example, "A, , , B" becomes "A, B".
            Do While sTemp.Contains(", , ")
                sTemp = sTemp.Replace(", , ", ", ")
            Loop
        End If
        If PanelNeeded = False Then
            Return ""
        Else
            If DescriptionMode = HingeDescriptionType.GlassOnly Then
                Return sTemp
            Else
                ' The executive free text goes after the slab specs, so it appears in the panel
                ' part and not in the glass part.
                If ExecutivePanelDescription <> "" Then
                    DoorPanelSpecs = DoorPanelSpecs & " " & ExecutivePanelDescription
                End If
                ' DoorPanelSpecs always ends with ", " so that the glass text follows Size
                ' cleanly; with no specs it becomes just ", ".
                If DoorPanelSpecs = "" Then
                    DoorPanelSpecs = ", "
                End If
                If Not DoorPanelSpecs.EndsWith(", ") Then
                    DoorPanelSpecs = DoorPanelSpecs & ", "
                End If
                ' An empty Size (for example Garage) drops the panel specs and their separator, so
                ' the result starts directly with the glass text.
                If Size = "" Then
                    DoorPanelSpecs = ""
                End If
                'Print the kick panel with the sidelite panel
                Dim kickpanel As String

                kickpanel = GenerateDescription_KickPanel(oW)

                ' The kick panel is printed only with sidelite panels, attached to the size with
                ' ", ".
                If kickpanel <> "" And PanelQG = "Sidelite Panel" Then
                    Size = Size & ", " & kickpanel
                End If


                ' For example, Size 32" X 80", specs " Smooth, " and glass "Clear" give 32" X 80"
                ' Smooth, Clear.
                Return Size & DoorPanelSpecs & sTemp

            End If
        End If
    End Function

End Class
