' Builds the text descriptions for a configured door line item on top of the generated description
' base class. GenerateDescriptions picks a language through TranslateTo and fills
' SourceCommon.ShortDescription, either through the base generator or through
' Desc_BuildLineItemDescription. It then tidies extra-field names, writes a compact summary into
' the comment room field, and finishes with product code, weight and custom fields. The compact
' summary runs from GenerateSuperShortDescription into the hinged variant, which walks every
' window set and joins name, operation, color, panel, frame and hardware lines. The language is
' held in one shared field, so each build sets it first, and BuildFRDescriptionForBOM saves and
' restores it around its French build.
Partial Public Class Description
    Inherits WeltaRia.PKLibrary.GeneratedScript_Description
    Private iGlobalOrder As Integer
    Private iTranslationID As Integer = 12

    ' //START DEBUG BLOCK
    Private bIsOldDescriptionMode As Boolean = False
    ' //END DEBUG BLOCK

    Private Const qgUNITTYPE As String = "Unit Type"
    ''' <summary>
    ''' Constants starting with qg name a question group and those starting with q name a question
    ''' inside a group; GenerateDescription_SingleQuestion takes them as a (group, question) pair,
    ''' for example (qgDOORPANEL, qDOORPANELGLASSFAMILY).
    ''' </summary>
    Private Const qUNIT_TYPE__ASSEMBLY As String = "Assembly"
    Private Const qgFRAME As String = "Frame"
    Private Const qFRAMEWeatherstrip As String = "Weatherstrip"
    Private Const qFRAMEWeatherStripColor As String = "Weatherstrip Color"
    Private Const qFRAMEJambDepth As String = "Jamb Width"
    Private Const qFRAMEExterialMaterial As String = "Exterior Frame Material"
    Private Const qFRAMEInteriorMaterial As String = "Interior Frame Material"
    Private Const qgDOORPANEL As String = "Door Panel"
    Private Const qDOORPANELGLASSFAMILY As String = "Door Glass Family"
    Private Const qDOORPANELGLASSSIZE As String = "Glass Size"
    Private Const qDOORPANELGLASSCAMING As String = "Caming Options"
    Private Const qDOORPANELGLASSNOVATECH As String = "Novatech Glass Name"
    Private Const qDOORPANELGLASSTRIMLITE As String = "Trimlite Glass Name"
    Private Const qDOORPANELGLASSSPECIALTY As String = "Specialty Glass Name"
    Private Const qDOORPANELGLASSVERRESELECT As String = "Verre Select Glass Name"
    Private Const qDOORPANELGLASSVITREART As String = "Vitre-Art Glass Name"
    Private Const qDOORPANELGLASSODL As String = "ODL Glass Name"
    Private Const qDOORPANELENERGETICGLASS As String = "Energetic Glass"
    Private Const qDOORPANELNOBLEPANEL As String = "Executive Panel"
    Private Const qDOORPANELSTEELSLABSTYLE As String = "Steel Slab Style"
    Private Const qDOORPANELFIBERGLASSSLAB As String = "Fiberglass Slab Style"
    Private Const qDOORPANELFIBERGLASSSLABTEXTURE As String = "Fiberglass Slab Texture"
    Private Const qDOORPANELGLASSMOULDING As String = "Glass Moulding"
    Private Const qDOORPANEL__MODEL_NRCAN As String = "Model NRCAN"
    Private Const qDOORPANEL__U_VALUE_METRIC As String = "U value metric"
    Private Const qDOORPANEL__U_VALUE_IMPERIAL As String = "U value imperial"
    Private Const qDOORPANEL__SOLAR_HEAT_GAIN_COEFFICIENT As String = "Solar Heat Gain Coefficient"
    Private Const qDOORPANEL__VISIBLE_TRANSMITTANCE As String = "Visible Transmittance"
    Private Const qDOORPANEL__ZONE As String = "Zone"
    Private Const qDOORPANEL_FIBERGLASSSLAB_MANUFACTURER As String = "Fiberglass Slab Manufacturer"
    Private Const qgSIDELITEPANEL As String = "Sidelite Panel"
    Private Const qSIDELITEGLASSFAMILY As String = "Sidelite Glass Family"
    Private Const qSIDELITEGLASSSIZE As String = "Sidelite Glass Size"
    Private Const qSIDELITEGLASSCAMING As String = "Sidelite Caming Options"
    Private Const qSIDELITEENERGETICGLASS As String = "Sidelite Energetic Glass"
    Private Const qSIDELITEGLASSNOVATECH As String = "Sidelite Novatech Glass Name"
    Private Const qSIDELITEGLASSTRIMLITE As String = "Sidelite Trimlite Glass Name"
    Private Const qSIDELITEGLASSSPECIALTY As String = "Sidelite Specialty Glass Name"
    Private Const qSIDELITEGLASSVERRESELECT As String = "Sidelite Verre Select Glass Name"
    Private Const qSIDELITEGLASSVITREART As String = "Sidelite Vitre-Art Glass Name"
    Private Const qSIDELITEGLASSODL As String = "Sidelite ODL Glass Name"
    Private Const qSIDELITEEXECUTIVEPANEL As String = "Sidelite Executive Panel"
    Private Const qSIDELITESTEELSTYLESLAB As String = "Steel Sidelite Style"
    Private Const qSIDELITEFIBERGLASSSLAB As String = "Fiberglass Sidelite Style"
    Private Const qSIDELITEFIBERGLASSSLABTEXTURE As String = "Fiberglass Sidelite Texture"
    Private Const qSIDELITEGLASSMOULDING As String = "Sidelite Glass Moulding"
    Private Const qSIDELITE__MODEL_NRCAN As String = "Sidelite Model NRCAN"
    Private Const qSIDELITE__U_VALUE_METRIC As String = "Sidelite U value metric"
    Private Const qSIDELITE__U_VALUE_IMPERIAL As String = "Sidelite U value imperial"
    Private Const qSIDELITE__SOLAR_HEAT_GAIN_COEFFICIENT As String = "Sidelite Solar Heat Gain Coefficient"
    Private Const qSIDELITE__VISIBLE_TRANSMITTANCE As String = "Sidelite Visible Transmittance"
    Private Const qSIDELITE__ZONE As String = "Sidelite Zone"
    Private Const qSIDELITEFIBERGLASSSLAB_MANUFACTURER As String = "Fiberglass Sidelite Manufacturer"
    Private Const qUNITTYPE_LIQUIDATION As String = "Liquidation"
    Private Const qgREQUIREDPANELS As String = "Required Panels"
    Private Const qgGLASS As String = "Glass"
    Private Const qgGRILLES As String = "Grilles"
    Private Const qgPARTS As String = "Parts"
    Private Const qgHARDWARE As String = "Hardware"
    Private Const qgSCREEN As String = "Screen"
    Private Const qgCOLORANDFINISH As String = "Color / Finish"
    Private Const qCOLORFINISHColor As String = "Color"
    Private Const qCOLORFINISHPaint As String = "Paint"
    Private Const qCOLORFINISHPaintColor As String = "Paint Color"
    ''' <summary>
    ''' A single double-quote character, appended after a width figure as its unit mark.
    ''' </summary>
    Private Const cFEET As String = """"
    Private Const NOVATECHGLASSMAXHEIGHT As Single = 82.258F

    ''' <summary>
    ''' In debug mode the getter ignores the backing field. If clientInfo is set, an empty
    ''' ClientName gives True and any other name gives False; if clientInfo is Nothing, the getter
    ''' reaches its end without a Return and yields the Boolean default, False. Outside debug mode
    ''' it returns whatever the setter last stored.
    ''' </summary>
    Public Property NewDescriptionModeEnabled() As Boolean
        Get
            'START DEBUG BLOCK
            If Me.DebugMode Then

                If Not Me.clientInfo Is Nothing Then
                    If Me.clientInfo.ClientName = "" Then

                        ' Systest client name
                        Return True
                    Else

                        Return False
                    End If
                End If
            Else
                Return bIsOldDescriptionMode
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' The setter always stores the value, but only the non-debug getter reads it back.
            bIsOldDescriptionMode = Value
        End Set
        'END DEBUG BLOCK

    End Property

    ''' <summary>
    ''' Returns the client's IntegrationID, or an empty string when no clientInfo is attached, so
    ''' callers never receive Nothing from this path.
    ''' </summary>
    Public Function GetClientID() As String
        If Not Me.clientInfo Is Nothing Then
            Return Me.clientInfo.IntegrationID
        End If
        Return ""
    End Function

#Region " Generate PK Description "
    'My language replaces the original global variable mylanguage in VB6 as well as the pass by value paradigmcommon.language
    Private Mylanguage As DescriptionLanguage = DescriptionLanguage.English

    ''' <summary>
    ''' The current output language shared by every description build in this class; each build sets
    ''' it immediately beforehand, and that is how the build's language is chosen.
    ''' </summary>
    Private Property TranslateTo() As DescriptionLanguage
        Get
            Return Mylanguage
        End Get
        Set(ByVal Value As DescriptionLanguage)
            Mylanguage = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills ShortDescription in the chosen language, then post-processes ExtraFields,
    ''' CommentRoomField, product code, weight and custom fields. Each of those later steps runs
    ''' after the description regardless of which description path was taken.
    ''' </summary>
    Public Overrides Sub GenerateDescriptions(ByVal SourceCommon As WeltaRia.MIREVELCommon)

        'The Commonlogic value for the controling question of the sidelite must be 'Show' 
        ' this controls the visibility of a complete sidelite on/off selection within the Liquidations unit type.
        If Not Me.UserObject Is Nothing Then
            ' For the debug user "qatester" only, each visible or Show-controlled text dropdown
            ' still answered "Unanswered" is set to its first visible real answer, marked as
            ' answered by code. Any exception stops the pass silently and description generation
            ' still continues.
            If Me.DebugMode Then
                If Me.UserObject.UserName = "qatester" Then
                    Try
                        Dim win As Window
                        For Each win In SourceCommon.Windows
                            Dim qg As QuestionGroup
                            For Each qg In win.QuestionGroups

                                Dim q As Question
                                For Each q In qg.Questions
                                    ' Visible questions and questions that common logic forces to
                                    ' Show both qualify, so a hidden sidelite controlled by its
                                    ' Show value is filled too.
                                    If q.Visible Or q.CommonLogicValue = CommonLogicValues.Show Then
                                        If q.QuestionType = QuestionTypes.TextDoubleDropDown Or q.QuestionType = QuestionTypes.TextSingleDropDown Then
                                            If Not q.CurrentAnswer Is Nothing Then
                                                If q.CurrentAnswerBackendName = "Unanswered" Then
                                                    Dim ans As Answer
                                                    For Each ans In q.Answers
                                                        If ans.Visible And Not ans.BackendName = "Unanswered" Then
                                                            q.SetCurrentAnswerByAnswerNameAndAnsweredBy(ans.BackendName, AnsweredBy.Code)
                                                            ' Leaves the answer loop as soon as one answer has
                                                            ' been applied, so only the first visible candidate
                                                            ' is used, and the loop carries on with the next
                                                            ' question.
                                                            GoTo SkipEmTricksTimeToMoveOnDaddy
                                                        End If
                                                    Next

                                                End If

                                            End If
                                        End If
                                    End If
SkipEmTricksTimeToMoveOnDaddy:
                                Next

                            Next

                        Next
                    Catch

                    End Try
                End If
            End If
        End If

        ' After this assignment, the non-debug getter returns True, so the new builder path is
        ' taken. In debug mode the getter decides from clientInfo instead, so the older base-class
        ' path below is reached only in debug mode with a non-empty client name or no clientInfo.
        Me.NewDescriptionModeEnabled = True


        ' Older path: the base class generator produces ShortDescription in the language set just
        ' before each call.
        If Me.NewDescriptionModeEnabled = False Then
            Dim IsEnglishText As String

            If CommonConstants.TranslateToEnglish(SourceCommon) Then
                TranslateTo = DescriptionLanguage.English

                ' The base generator writes ShortDescription, which is then read back and kept
                ' before a second build in the other language.
                MyBase.GenerateDescriptions(SourceCommon)

                IsEnglishText = SourceCommon.ShortDescription
                If DebugMode = True Then
                    TranslateTo = DescriptionLanguage.French
                    MyBase.GenerateDescriptions(SourceCommon)
                    SourceCommon.ShortDescription = SourceCommon.ShortDescription & vbNewLine & vbNewLine & "English Description:" & vbNewLine & IsEnglishText
                End If

            ElseIf CommonConstants.TranslateToFrench(SourceCommon) Then
                TranslateTo = DescriptionLanguage.French
                MyBase.GenerateDescriptions(SourceCommon)

                Dim IsFrenchText As String = SourceCommon.ShortDescription
                If DebugMode = True Then
                    TranslateTo = DescriptionLanguage.English
                    MyBase.GenerateDescriptions(SourceCommon)
                    SourceCommon.ShortDescription = SourceCommon.ShortDescription & vbNewLine & vbNewLine & "French Description:" & vbNewLine & IsFrenchText
                End If
            Else

                MyBase.GenerateDescriptions(SourceCommon)
            End If

            ' In debug mode this runs after whichever branch above was taken and builds French,
            ' then English. This sequence leaves TranslateTo set to English before the comment
            ' room summary below is built.
            If DebugMode = True Then
                TranslateTo = DescriptionLanguage.French
                MyBase.GenerateDescriptions(SourceCommon)
                Dim IsFrenchDesc As String = SourceCommon.ShortDescription
                TranslateTo = DescriptionLanguage.English
                MyBase.GenerateDescriptions(SourceCommon)
                SourceCommon.ShortDescription = SourceCommon.ShortDescription & vbNewLine & vbNewLine & "French Description:" & vbNewLine & IsFrenchDesc
            End If
        Else
            'DEBUG CODE FOR NEW
            If Me.DebugMode = True Then
                SourceCommon.ShortDescription = ""

                TranslateTo = DescriptionLanguage.English

                ' A fresh clsDescription is passed to every build so that no state carries over
                ' from the English build into the French one.
                SourceCommon.ShortDescription = Desc_BuildLineItemDescription(SourceCommon, New NonCS_Description.clsDescription).FullLineItemDescription
                Dim IsEnglishText = SourceCommon.ShortDescription
                SourceCommon.ShortDescription = ""
                TranslateTo = DescriptionLanguage.French
                SourceCommon.ShortDescription = Desc_BuildLineItemDescription(SourceCommon, New NonCS_Description.clsDescription).FullLineItemDescription
                Dim sIsFrenchText = SourceCommon.ShortDescription
                SourceCommon.ShortDescription = ""
                SourceCommon.ShortDescription = "English Description : " & vbNewLine & IsEnglishText & vbNewLine & vbNewLine & "French Description : " & vbNewLine & sIsFrenchText
            Else
                ' Normal path: ShortDescription is cleared, then built once. English is used when
                ' neither language test matches.
                SourceCommon.ShortDescription = ""
                If Common.CommonConstants.TranslateToEnglish(SourceCommon) Then
                    TranslateTo = DescriptionLanguage.English
                ElseIf Common.CommonConstants.TranslateToFrench(SourceCommon) Then
                    TranslateTo = DescriptionLanguage.French
                Else
                    TranslateTo = DescriptionLanguage.English
                End If
                SourceCommon.ShortDescription = Desc_BuildLineItemDescription(SourceCommon, New NonCS_Description.clsDescription).FullLineItemDescription
            End If

        End If
        Dim i As Integer

        Try
            If Not SourceCommon.ExtraFields Is Nothing Then


                If SourceCommon.ExtraFields.Count > 0 Then

                    ' Normalises slashes in extra-field names. The " / " replacement has to run
                    ' first: "Color / Finish" becomes "Color Finish", whereas replacing "/" alone
                    ' would leave "Color   Finish" with three spaces. Any exception stops the pass
                    ' and is ignored.
                    For i = 0 To CInt(SourceCommon.ExtraFields.Count - 1)
                        If InStr(SourceCommon.ExtraFields.Item(i).Name, " / ") > 0 Then
                            SourceCommon.ExtraFields.Item(i).Name = Replace(SourceCommon.ExtraFields.Item(i).Name, " / ", " ")
                        End If
                        If InStr(SourceCommon.ExtraFields.Item(i).Name, "/") > 0 Then
                            SourceCommon.ExtraFields.Item(i).Name = Replace(SourceCommon.ExtraFields.Item(i).Name, "/", " ")
                        End If
                    Next

                End If
            End If
        Catch ex As Exception

        End Try

        ' The client group is read from the first window only. An empty summary (wrong product or
        ' client group, or a swallowed error) leaves CommentRoomField and its edited flag
        ' untouched.
        If SourceCommon.Windows.Count > 0 Then
            Dim ClientGroup As String = CSSharedFunctions.GetClientGroup(SourceCommon.Windows(0))
            ' The TranslateTo passed here is whatever language the description branch above left
            ' behind, not necessarily the customer's language.
            Dim s As String = GenerateSuperShortDescription(SourceCommon, ClientGroup, TranslateTo)
            If s <> "" Then
                SourceCommon.CommentRoomField = s
                SourceCommon.CommentRoomFieldEdited = True
            End If

        End If
        ' Product code, weight and custom fields are set after all description text is final.
        ' Weight is skipped for parts.
        SetConfigurationProductCode(SourceCommon)

        'PE-2780: Don't Calculate() the weight for a Part
        If Not IsThisAPart(SourceCommon) Then
            CalculateWeight(SourceCommon)
        End If

        SetLineItemCustomFields(SourceCommon)

    End Sub

    ''' <summary>
    ''' Builds a French line-item description for another consumer without disturbing the current
    ''' language. The previous TranslateTo is restored afterwards, so later builds in
    ''' GenerateDescriptions keep the caller's language.
    ''' </summary>
    Public Function BuildFRDescriptionForBOM(ByVal SourceCommon As WeltaRia.MIREVELCommon) As String
        Dim sText As String = ""
        Dim oldLanguage As DescriptionLanguage = TranslateTo
        TranslateTo = DescriptionLanguage.French
        sText = Desc_BuildLineItemDescription(SourceCommon, New NonCS_Description.clsDescription).FullLineItemDescription
        TranslateTo = oldLanguage

        Return sText
    End Function


    ''' <summary>
    ''' Only hinge doors get a summary; everything else returns an empty string. Any exception from
    ''' the hinged builder is swallowed and also yields an empty string.
    ''' </summary>
    Public Function GenerateSuperShortDescription(ByVal sourceCommon As WeltaRia.VSACommon, ByVal ClientGroup As String, ByVal TranslateTo As DescriptionLanguage) As String
        Dim sGenerateSuperShortDescription As String = ""

        If IsThisAHingeDoor(sourceCommon) Then
            Try
                sGenerateSuperShortDescription = GenerateSuperShortDescriptionHinged(sourceCommon, ClientGroup, TranslateTo)
            Catch ex As Exception

            End Try
        End If
        Return sGenerateSuperShortDescription

    End Function
    ''' <summary>
    ''' The parameter TranslateTo shadows the class property inside this method, so the caller's
    ''' argument sets the language. Only client group N1285, compared case-insensitively, produces
    ''' text; any other group falls through the Select and returns an empty string.
    ''' </summary>
    Public Function GenerateSuperShortDescriptionHinged(ByVal oCommon As WeltaRia.VSACommon, ByVal ClientGroup As String, ByVal TranslateTo As DescriptionLanguage) As String
        Dim sGenerateSuperShortDescription As String = ""

        Dim sFrame As String
        Dim sHardware As String
        Dim o_mainPanel As WeltaRia.Window
        Dim o_SideLitePanel As WeltaRia.Window
        Dim sCloseOrientation As String
        Select Case ClientGroup.ToUpper
            Case "N1285"
                sHardware = ""
                sFrame = ""


                Dim ws As WeltaRia.Windowset
                For Each ws In oCommon.WindowSets
                    ' The name-and-series text is flattened to one line: newlines become spaces
                    ' and doubled spaces are collapsed once. Each window set appends its own name
                    ' block.
                    sGenerateSuperShortDescription = sGenerateSuperShortDescription & GenerateShortDescription_Name_and_Series(oCommon, ws, False, HingeDescriptionType.CompleteUnit).Replace(vbNewLine, " ").Replace("  ", " ")

                    o_mainPanel = Me.GetMainPanel(ws)
                    o_SideLitePanel = Me.GetSidelitePanel(ws)
                    If Not o_mainPanel Is Nothing Then
                        ' The operation answer comes from the Unit Type group. It is followed by a
                        ' language-specific note that the hand is viewed from the exterior.
                        sCloseOrientation = GenerateDescription_SingleQuestion(o_mainPanel, qgUNITTYPE, "Operation / Venting", TranslateTo, "", True)
                        If TranslateTo = DescriptionLanguage.English Then
                            sGenerateSuperShortDescription = sGenerateSuperShortDescription & vbNewLine & sCloseOrientation & " (Viewed from the exterior)"
                        Else
                            sGenerateSuperShortDescription = sGenerateSuperShortDescription & vbNewLine & sCloseOrientation & " (Vue de l'extérieur)"
                        End If
                    End If

                    sGenerateSuperShortDescription = sGenerateSuperShortDescription & vbNewLine & GenerateShortDescription_Color(ws, TranslateTo)

                    If Not o_mainPanel Is Nothing Then
                        ' Sliders skip the door panel and hardware lines; the frame line is still
                        ' taken for them.
                        If Not o_mainPanel.ProductType = ProductTypes.Slider Then
                            sGenerateSuperShortDescription = sGenerateSuperShortDescription & vbNewLine & GenerateShortDescription_DoorPanel(o_mainPanel, TranslateTo)
                        End If

                        ' sFrame and sHardware are overwritten on every window set with a main
                        ' panel, so only the last set's frame and hardware appear. They are
                        ' appended once after the loop, not per set.
                        sFrame = GenerateShortDescription_Frame(o_mainPanel, TranslateTo)
                        If Not o_mainPanel.ProductType = ProductTypes.Slider Then
                            sHardware = GenerateShortDescription_Hardware(o_mainPanel, TranslateTo)
                        End If
                    End If


                    ' A sidelite window, when present, adds its own line through the same panel
                    ' builder, which switches to its sidelite branch because the window is fixed.
                    If Not o_SideLitePanel Is Nothing Then
                        sGenerateSuperShortDescription = sGenerateSuperShortDescription & vbNewLine & GenerateShortDescription_DoorPanel(o_SideLitePanel, TranslateTo)
                    End If

                Next

                If Not sFrame = "" Then
                    sGenerateSuperShortDescription = sGenerateSuperShortDescription & vbNewLine & sFrame
                End If
                If Not sHardware = "" Then
                    sGenerateSuperShortDescription = sGenerateSuperShortDescription & vbNewLine & sHardware
                End If

                ' The summary is capped at 249 characters before the final space cleanup. For
                ' example, a 300-character result keeps characters 0 through 248, which may cut a
                ' word or line in half.
                If sGenerateSuperShortDescription.Length > 249 Then
                    sGenerateSuperShortDescription = sGenerateSuperShortDescription.Substring(0, 249)
                End If

        End Select
        ' The final Replace collapses each pair of spaces once, so three spaces in a row still
        ' become two.
        Return sGenerateSuperShortDescription.Replace("  ", " ")
    End Function

    ''' <summary>
    ''' Builds one "Door Panel" or "Sidelite Panels" line for a window. Non-fixed windows are
    ''' described as door panels and fixed ones as sidelites, using the matching question group.
    ''' </summary>
    Private Function GenerateShortDescription_DoorPanel(ByVal ow As WeltaRia.Window, ByVal translateto As DescriptionLanguage) As String
        Dim sShortDescriptionMainPanel As String = ""
        Dim sCallWidth As String = ""

        ' The width label prefers the Call Width answer's display name; each level is null-checked
        ' because any window may lack the dimension or its answer.
        If Not ow.Dimensions Is Nothing Then
            If Not ow.Dimensions.Item("Call Width") Is Nothing Then
                If Not ow.Dimensions.Item("Call Width").CurrentAnswer Is Nothing Then
                    sCallWidth = ow.Dimensions.Item("Call Width").CurrentAnswer.DisplayName
                End If
            End If
        End If

        ' When no call width is answered, a "Custom" or "Sur mesure" label is built from Frame
        ' Width. The width is converted to a fraction at a precision of 0.015625, which is one
        ' sixty-fourth, and followed by the double-quote mark. If neither dimension exists, the
        ' width stays empty and the line starts with ", ".
        If sCallWidth.Replace(" ", "") = "" Then
            If Not ow.Dimensions Is Nothing Then
                If Not ow.Dimensions.Item("Frame Width") Is Nothing Then
                    If translateto = DescriptionLanguage.French Then
                        sCallWidth = "Sur mesure "
                    Else
                        sCallWidth = "Custom "
                    End If
                    sCallWidth = sCallWidth & ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(ow.Dimensions.Item("Frame Width").Value, 0.015625F, 0) & cFEET
                End If
            End If
        End If

        ' The text always starts with the width and a comma. The family keyword checks below run
        ' over this whole string, width included, not just the family answer.
        sShortDescriptionMainPanel = sCallWidth & ", "
        If Not ow.ProductType = ProductTypes.FixedOrNonopening Then
            sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSFAMILY, translateto, "", False)
            ' Manufacturer families pull every manufacturer glass-name question in turn.
            ' Unanswered or hidden ones are expected to add nothing, so only the matching brand's
            ' name shows, followed by glass size and caming.
            If sShortDescriptionMainPanel.ToUpper.Contains("NOVATECH") Or sShortDescriptionMainPanel.ToUpper.Contains("TRIMLITE") Or sShortDescriptionMainPanel.ToUpper.Contains("MASONITE") Or sShortDescriptionMainPanel.ToUpper.Contains("ODL") Or sShortDescriptionMainPanel.ToUpper.Contains("VERRE") Or sShortDescriptionMainPanel.ToUpper.Contains("VITRE") Then
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & " "

                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSNOVATECH, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSSPECIALTY, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSTRIMLITE, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSVERRESELECT, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSVITREART, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSODL, translateto, "", False)

                sShortDescriptionMainPanel = sShortDescriptionMainPanel & " " & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSSIZE, translateto, "", False) & " " & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSCAMING, translateto, "", False) & " "

            ElseIf sShortDescriptionMainPanel.ToUpper.Contains("STANDARD") Then
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELGLASSSIZE, translateto, "", False) & " "
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, "Standard Glass Strength", translateto, "", False) & " "
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, "Standard Glazing Type", translateto, "", False) & " "
            End If
            sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgDOORPANEL, qDOORPANELENERGETICGLASS, translateto, "", False)
            ' This test is always true, since the string already holds at least ", ". The
            ' language-specific header is therefore always added.
            If Not sShortDescriptionMainPanel = "" Then
                If translateto = DescriptionLanguage.English Then
                    GenerateShortDescription_DoorPanel = "Door Panel : " & sShortDescriptionMainPanel
                Else
                    GenerateShortDescription_DoorPanel = "Panneau de Porte : " & sShortDescriptionMainPanel
                End If
            End If
        Else
            ' The sidelite branch mirrors the door branch with the sidelite questions. Two
            ' differences: the standard case puts an extra space before the size, and it lists
            ' glazing type before strength.
            sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSFAMILY, translateto, "", False)
            If sShortDescriptionMainPanel.ToUpper.Contains("NOVATECH") Or sShortDescriptionMainPanel.ToUpper.Contains("TRIMLITE") Or sShortDescriptionMainPanel.ToUpper.Contains("MASONITE") Or sShortDescriptionMainPanel.ToUpper.Contains("ODL") Or sShortDescriptionMainPanel.ToUpper.Contains("VERRE") Or sShortDescriptionMainPanel.ToUpper.Contains("VITRE") Then
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & " "

                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSNOVATECH, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSSPECIALTY, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSTRIMLITE, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSVERRESELECT, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSVITREART, translateto, "", False)
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSODL, translateto, "", False)

                sShortDescriptionMainPanel = sShortDescriptionMainPanel & " " & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSSIZE, translateto, "", False) & " " & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSCAMING, translateto, "", False) & " "


            ElseIf sShortDescriptionMainPanel.ToUpper.Contains("STANDARD") Then
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & " " & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEGLASSSIZE, translateto, "", False) & " "
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, "Sidelite Standard Glazing Type", translateto, "", False) & " "
                sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, "Sidelite Standard Glass Strength", translateto, "", False) & " "
            End If

            sShortDescriptionMainPanel = sShortDescriptionMainPanel & GenerateDescription_SingleQuestion(ow, qgSIDELITEPANEL, qSIDELITEENERGETICGLASS, translateto, "", False)
            ' As in the door branch, the string is never empty here, so the header is always
            ' applied.
            If Not sShortDescriptionMainPanel = "" Then
                If translateto = DescriptionLanguage.English Then
                    GenerateShortDescription_DoorPanel = "Sidelite Panels : " & sShortDescriptionMainPanel
                Else
                    GenerateShortDescription_DoorPanel = "Panneau Latéral : " & sShortDescriptionMainPanel
                End If
            End If

        End If

    End Function

#End Region


#Region " Constant translations "
    ''' <summary>
    ''' These repeat the group and question names held by qgDOORPANEL, qgSIDELITEPANEL,
    ''' qSIDELITEGLASSFAMILY and qDOORPANELGLASSFAMILY under shorter names.
    ''' </summary>
    Private Const DOORPANEL = "Door Panel"
    Private Const SIDELITEPANEL = "Sidelite Panel"
    Private Const SIDELITEGLASS = "Sidelite Glass Family"
    Private Const DOORGLASS = "Door Glass Family"


#End Region

End Class
