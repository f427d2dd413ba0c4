' Builds the frame part of a window's description text, in English or French, for toplite and
' slider products. Each builder walks the visible questions of the window's qgFRAME question
' group. It first captures raw numeric values by question backend name, then formats answered
' questions through GenerateDescription_QuestionFormatter and the TranslateValuetoFrench helpers.
' Finally it joins the pieces into one comma-separated string. The slider builder gathers jamb
' depths into a JambDefinition and must call Recalculate before reading RealOverall. Both read the
' shared TranslateTo setting and use dec2frac with 6 to print measurements followed by a
' double-quote character.
Imports Microsoft.VisualBasic

Imports WeltaRia

Partial Public Class Description
    Inherits GeneratedScript_Description

    ''' <summary>
    ''' Selects which side or sides of a unit a colour finish applies to; the numeric values 0 to 3
    ''' are fixed explicitly, so stored or compared integers keep their meaning.
    ''' </summary>
    Private Enum ColorFinishBySideMode
        Exterior = 0
        Interior = 1
        both = 2
        None = 3

    End Enum

    ''' <summary>
    ''' Kinds of item a translation lookup can target; members are numbered 0 to 4 in declaration
    ''' order.
    ''' </summary>
    Private Enum TranslationAreas
        Answer = 0
        Question = 1
        QuestionGroup = 2
        GrilleApp = 3
        GrillePattern = 4
    End Enum

    ''' <summary>
    ''' Output language for generated text; the builders in this class compare TranslateTo against
    ''' these members to pick English or French wording.
    ''' </summary>
    Public Enum DescriptionLanguage
        English = 0
        French = 1

    End Enum


    ''' <summary>
    ''' Each member's value equals the number in its name, so casting an integer width such as 30
    ''' yields S30inches directly, while Custom is 0.
    ''' </summary>
    Private Enum SlabSizes
        S24inches = 24
        S28inches = 28
        S29inches = 29
        S30inches = 30
        S32inches = 32
        S34inches = 34
        S35inches = 35
        S36inches = 36
        S42inches = 42
        Custom = 0

    End Enum

    ''' <summary>
    ''' Product categories numbered 1 to 9, with the catch-all Other set apart at 99 so later
    ''' categories can be added below it without renumbering.
    ''' </summary>
    Private Enum SimplifiedProductType
        DirectSet = 1
        SingleEntryDoor = 2
        DoubleEntryDoor = 3
        TripleEntryDoor = 4
        DoubleSlidingDoor = 5
        TripleSlidingDoor = 6
        Toplite = 7
        QuadEntryDoor = 8
        QuadSlidingDoor = 9
        Other = 99
    End Enum

#Region "Enums"
    ''' <summary>
    ''' Values are grouped by tens: slab and glass parts in 9 to 12, frame components from 20 to 33,
    ''' brickmould at 40 and panel at 50, leaving room inside each band.
    ''' </summary>
    Public Enum HingeDescriptionType
        CompleteUnit = 0
        SlabOnly = 9 'QAD
        Sweep = 10
        GlassOnly = 11
        GlassMouldingOnly = 12
        FrameOnly = 20
        SillExtension = 21
        Sill = 22
        Head = 23
        RightJamb = 24
        LeftJamb = 25
        Jambs = 26
        InteriorCapping = 27
        ExteriorCapping = 28
        LeftPost = 29
        RightPost = 30
        CenterPost = 31
        Posts = 32
        ScreenOnly = 33
        Brickmould = 40
        PanelOnly = 50
    End Enum

    ''' <summary>
    ''' Shares its numbers with HingeDescriptionType for every member the two have in common, such
    ''' as FrameOnly = 20 and Brickmould = 40, so the same integer means the same part for both
    ''' product families.
    ''' </summary>
    Public Enum SliderDescriptionType
        CompleteUnit = 0
        GlassOnly = 11
        FrameOnly = 20
        SillExtension = 21
        Sill = 22
        Head = 23
        RightJamb = 24
        LeftJamb = 25
        Jambs = 26
        InteriorCapping = 27
        ExteriorCapping = 28
        ScreenOnly = 33
        Brickmould = 40
        PanelOnly = 50
    End Enum

#End Region
    ''' <summary>
    ''' Holds the jamb depth pieces for one slider frame; the fields are filled question by question
    ''' while the frame group is scanned, then reconciled by Recalculate.
    ''' </summary>
    Private Structure JambDefinition
        Dim InteriorExt As Single
        Dim ExteriorExt As Single
        Dim BaseJamb As Single
        Dim framethickness As Single
        Dim overallDepth As Single
        Private RealOverallDepth As Single
        Dim InteriorMaterial As String
        Dim ExteriorMaterial As String
        Dim InteriorApplicationMethod As String
        Dim ExteriorApplicationMethod As String
        Dim InteriorExtensionMaterial As String
        Dim ExteriorExtensionMaterial As String
        Dim IsCustom As Boolean

        ''' <summary>
        ''' Fills whichever depth is still zero from the other two, in this order. For example,
        ''' BaseJamb 4.5 with InteriorExt 2 and overallDepth 0 gives overallDepth 6.5.
        ''' Alternatively, overallDepth 6.5 with BaseJamb 4.5 and InteriorExt 0 gives InteriorExt 2.
        ''' If both overallDepth and BaseJamb are zero, overallDepth becomes InteriorExt and
        ''' BaseJamb stays 0.
        ''' </summary>
        Public Sub Recalculate()
            If overallDepth = 0 Then
                overallDepth = BaseJamb + InteriorExt
            End If
            If BaseJamb = 0 Then
                BaseJamb = overallDepth - InteriorExt
            End If
            If InteriorExt = 0 And overallDepth - BaseJamb <> 0 Then
                InteriorExt = overallDepth - BaseJamb
            End If
        End Sub

        ''' <summary>
        ''' Overall depth plus the exterior extension; it equals BaseJamb only when neither
        ''' extension adds depth, which is how the slider builder decides between a single-dimension
        ''' and a two-dimension jamb text.
        ''' </summary>
        Public ReadOnly Property RealOverall As Single
            Get
                Return overallDepth + ExteriorExt ''Keeps getting thrown off by the legacy pick list value and the custom entries
            End Get

        End Property

    End Structure

    ''' <summary>
    ''' Returns the toplite frame text as jamb size, optional thickness, frame extensions and other
    ''' listed answers, followed by a brickmould or nail fin block that carries its own leading
    ''' comma. For example, if the frame group is absent, every part stays empty: the brickmould
    ''' block collapses to blank and is dropped, so the result is an empty string.
    ''' </summary>
    Private Function GenerateDescription_Frame2_Toplite(ByVal oW As Window) As String

        Dim otherjambextension As String = ""

        Dim stileDescription As String ''e.g., "5 - 5/8" x 2 - 1/2" or sometimes ""

        Dim jambwidths As Single
        Dim OverallWidth As Single
        Dim JambOverallWidth As String

        Dim FrameDescription As String

        Dim BrickMould_width As String
        Dim BrickMould_height As String
        Dim brickmould_installation As String
        Dim brickmould_or_nailfin As String
        Dim brickmould_nailfin_description As String
        Dim Brickmoulddescription As String


        Dim stileThickness As String
        Dim Prep_Toplite_for_Brickmould As String
        Dim Prep_for_BM_Left As String
        Dim Prep_for_BM_Right As String
        Dim Prep_for_BM_Top As String
        Dim Prep_for_BM_Bottom As String


        Dim ExteriorJambExtensionWidth As Single
        Dim InteriorJambExtension_Width As Single
        Dim ExteriorJambExtension_Width As String
        Dim InteriorJambExtension_Description As String
        Dim ExteriorJambDepth As String

        Dim FrameDescriptionHolder As String
        Dim flag_BrickMouldOrNailFin_Question As Boolean
        Dim sillDepth As Single

        Dim flag_sill_extended As Boolean

        Dim SillExtensionWidth As String


        ' Every string starts empty so the later concatenations and <> "" tests never meet
        ' Nothing.
        FrameDescription = ""
        stileThickness = ""
        stileDescription = ""
        JambOverallWidth = ""
        Brickmoulddescription = ""
        brickmould_installation = ""
        brickmould_or_nailfin = ""
        brickmould_nailfin_description = ""
        FrameDescriptionHolder = ""
        BrickMould_height = ""
        BrickMould_width = ""
        Prep_Toplite_for_Brickmould = ""
        Prep_for_BM_Left = ""
        Prep_for_BM_Right = ""
        Prep_for_BM_Top = ""
        Prep_for_BM_Bottom = ""
        InteriorJambExtension_Description = ""
        ExteriorJambDepth = ""
        SillExtensionWidth = ""
        ExteriorJambExtension_Width = ""

        OverallWidth = 0
        ExteriorJambExtensionWidth = 0
        InteriorJambExtension_Width = 0
        jambwidths = 0
        sillDepth = 0

        flag_sill_extended = False

        Dim dName As String
        Dim dValue As String

        Dim asbackendname As String

        ' Only questions with Visible = True contribute; hidden questions are ignored even if
        ' answered.
        If oW.QuestionGroups(qgFRAME) IsNot Nothing Then

            For Each oq As Question In oW.QuestionGroups(qgFRAME).Questions

                If oq IsNot Nothing Then
                    If oq.Visible = True Then
                        ' This first chain captures raw numbers whether or not the question is
                        ' answered. The custom overall width and "Other Jamb Extension Width" both
                        ' write OverallWidth, so whichever appears later in the group wins.
                        If oq.BackendName = "Custom Jamb Overall Width" Then
                            JambOverallWidth = oq.CurrentFloatValue.ToString
                            OverallWidth = oq.CurrentFloatValue
                        ElseIf oq.BackendName = "Custom Exterior Jamb Extension Depth" Then
                            ExteriorJambDepth = oq.CurrentFloatValue.ToString
                            ExteriorJambExtensionWidth = oq.CurrentFloatValue
                        ElseIf oq.BackendName = "Custom Interior Jamb Extension Width" Then
                            InteriorJambExtension_Description = oq.CurrentFloatValue.ToString
                            InteriorJambExtension_Width = oq.CurrentFloatValue
                        ElseIf oq.BackendName = "Brickmould Width (tip to tip)" Then
                            BrickMould_width = oq.CurrentFloatValue.ToString
                        ElseIf oq.BackendName = "Brickmould Height (tip to tip)" Then
                            BrickMould_height = oq.CurrentFloatValue.ToString
                        ElseIf oq.BackendName = "Other Jamb Extension Width" Then
                            ' The raw float comes from the chosen answer, not CurrentFloatValue,
                            ' so an unanswered question leaves the width untouched.
                            If oq.CurrentAnswer IsNot Nothing Then
                                JambOverallWidth = oq.CurrentAnswer.FloatValue.ToString
                                OverallWidth = oq.CurrentAnswer.FloatValue
                            End If
                        ElseIf oq.BackendName = "Sill Depth" Then
                            sillDepth = oq.CurrentFloatValue
                        ElseIf oq.BackendName = "Sill Extended to sit brickmould" Then
                            If oq.CurrentAnswer IsNot Nothing Then
                                If oq.CurrentAnswer.BackendName = "Sill extended to sit brickmould" Then
                                    flag_sill_extended = True
                                End If
                            End If
                        End If


                        ' This second pass builds display text and runs only for questions that
                        ' have an answer object.
                        If oq.CurrentAnswer IsNot Nothing Then

                            asbackendname = ""
                            ' The backend name is upper-cased, so an answer named "Unanswered" in
                            ' any casing is skipped by the next Select.
                            asbackendname = oq.CurrentAnswer.BackendName.ToUpper()

                            dValue = oq.CurrentAnswer.StringValue


                            dName = oq.DisplayName

                            ' Cleared per question; the brickmould cases set it so the separator
                            ' test further down sees it for the current question only.
                            flag_BrickMouldOrNailFin_Question = False


                            Select Case asbackendname
                                Case "UNANSWERED"

                                Case Else
                                    Select Case oq.BackendName
                                        ' The answer text is kept as is, apart from translation,
                                        ' and is used only as a fallback when a custom extension
                                        ' question is shown but neither extension width is
                                        ' positive.
                                        Case "Custom Exterior Jamb Extension Width"
                                            If TranslateTo = DescriptionLanguage.French Then
                                                dValue = TranslateValuetoFrench_Answer(dValue)
                                            End If

                                            ExteriorJambExtension_Width = dValue

                                        Case "Transom Frame Material"
                                            ''Skip this

                                        Case Else
                                            ' Only a non-empty dValue after formatting goes on to
                                            ' translation and placement; an empty one drops the
                                            ' question from the text.
                                            GenerateDescription_QuestionFormatter(qgFRAME, oq.BackendName, dName, dValue, oq.CurrentAnswer.BackendName)
                                            If dValue <> "" Then

                                                If TranslateTo = DescriptionLanguage.French Then
                                                    dValue = TranslateValuetoFrench_Answer(dValue)
                                                End If

                                                Select Case oq.BackendName

                                                    Case "Frame Thickness"
                                                        ' Thickness text is kept apart and later joined
                                                        ' after the jamb size as "size x thickness".
                                                        stileThickness = dValue
                                                    Case qFRAMEJambDepth
                                                        stileDescription = dValue
                                                        jambwidths = oq.CurrentAnswer.FloatValue
                                                    ' The brickmould or nail fin answers feed the
                                                    ' separate brickmould block rather than the comma
                                                    ' list in otherjambextension.
                                                    Case "Brickmould or Nail Fin"
                                                        brickmould_or_nailfin = dValue
                                                        flag_BrickMouldOrNailFin_Question = True
                                                    ' Removes the word "Brickmould", or its French
                                                    ' equivalent, so it is not repeated in the block.
                                                    ' For instance, "Brickmould Applied" becomes "
                                                    ' Applied", and the leftover spaces are collapsed
                                                    ' later.
                                                    Case "Brickmould Installation"
                                                        If TranslateTo = DescriptionLanguage.French Then
                                                            brickmould_installation = dValue.Replace("Moulure à brique", "")
                                                        Else
                                                            brickmould_installation = dValue.Replace("Brickmould", "")
                                                        End If

                                                        ' Applied in both languages after the
                                                        ' language-specific removal.
                                                        brickmould_installation = brickmould_installation.Replace("Moustiquaire ", "")
                                                        flag_BrickMouldOrNailFin_Question = True
                                                    ' The size text waits in FrameDescriptionHolder
                                                    ' until the loop ends, when the tip-to-tip width and
                                                    ' height are appended.
                                                    Case "Brickmould Size"
                                                        FrameDescriptionHolder = dValue
                                                        flag_BrickMouldOrNailFin_Question = True
                                                    ' The prep answers are stored per side and assembled
                                                    ' after the loop into one parenthesised list.
                                                    Case "Prep Toplite for Brickmould"
                                                        Prep_Toplite_for_Brickmould = dValue
                                                    Case "Prep for BM (Top)"
                                                        Prep_for_BM_Top = dValue
                                                    Case "Prep for BM (Bottom)"
                                                        Prep_for_BM_Bottom = dValue
                                                    Case "Prep for BM (Left)"
                                                        Prep_for_BM_Left = dValue
                                                    Case "Prep for BM (Right)"
                                                        Prep_for_BM_Right = dValue
                                                    Case "Other Jamb Extension Width"
                                                        ' Added only when the display text contains the
                                                        ' overall width already shown as the jamb size. That
                                                        ' width, its double-quote mark and the following
                                                        ' space are cut out along with parentheses, leaving
                                                        ' just the remaining wording for the list.
                                                        If dValue.Contains(dec2frac(OverallWidth, 6) & """") Then
                                                            dValue = dValue.Replace(dec2frac(OverallWidth, 6) & """ ", "")
                                                            dValue = dValue.Replace(")", "").Replace("(", "")

                                                            If otherjambextension.Length > 0 And flag_BrickMouldOrNailFin_Question = False Then
                                                                otherjambextension &= ", "
                                                            End If
                                                            otherjambextension &= dValue
                                                        End If

                                                    Case Else

                                                        ' Any other formatted answer is appended to the
                                                        ' comma-separated list, with a separator only when
                                                        ' the list already has text.
                                                        If otherjambextension.Length > 0 And flag_BrickMouldOrNailFin_Question = False Then
                                                            otherjambextension &= ", "
                                                        End If
                                                        otherjambextension &= dValue


                                                End Select

                                            End If
                                    End Select
                            End Select

                        End If
                    End If
                End If

            Next

        End If

        ' A custom or "Other" overall width replaces the jamb-depth answer text with the bare
        ' dec2frac width and a double-quote mark.
        If JambOverallWidth <> "" Then
            stileDescription = dec2frac(OverallWidth, 6) & """"
        End If

        ' Width and height are the raw float strings, not dec2frac output. For example, size
        ' "Standard" with 40.5 and 82 gives ", Standard 40.5 x 82".
        If FrameDescriptionHolder <> "" Then
            FrameDescriptionHolder = FrameDescriptionHolder & " " & BrickMould_width & " x " & BrickMould_height
            FrameDescriptionHolder = ", " & FrameDescriptionHolder
        End If


        ' Joined with single spaces even when a part is empty; the double spaces this leaves are
        ' collapsed further down.
        brickmould_nailfin_description = brickmould_or_nailfin & " " & brickmould_installation & " " & Brickmoulddescription & FrameDescriptionHolder

        ' Sides are listed in the fixed order Left, Right, Top, Bottom inside parentheses. For
        ' example, with Left "L" and Top "T" set, the text ", Prep (L, T, " is trimmed to ", Prep
        ' (L, T" and then closed with ")".
        If Prep_Toplite_for_Brickmould <> "" Then
            brickmould_nailfin_description = brickmould_nailfin_description & ", " & Prep_Toplite_for_Brickmould & " ("

            If Prep_for_BM_Left <> "" Then
                brickmould_nailfin_description = brickmould_nailfin_description & Prep_for_BM_Left & ", "
            End If
            If Prep_for_BM_Right <> "" Then
                brickmould_nailfin_description = brickmould_nailfin_description & Prep_for_BM_Right & ", "
            End If

            If Prep_for_BM_Top <> "" Then
                brickmould_nailfin_description = brickmould_nailfin_description & Prep_for_BM_Top & ", "
            End If

            If Prep_for_BM_Bottom <> "" Then
                brickmould_nailfin_description = brickmould_nailfin_description & Prep_for_BM_Bottom
            End If
            ' TrimEnd removes every trailing space and then every trailing comma, not just one ",
            ' " pair.
            If brickmould_nailfin_description.EndsWith(", ") Then
                brickmould_nailfin_description = brickmould_nailfin_description.TrimEnd(" "c).TrimEnd(","c)
            End If
            brickmould_nailfin_description = brickmould_nailfin_description & ")"
        End If

        ' A single pass turns each pair of spaces into one.
        brickmould_nailfin_description = brickmould_nailfin_description.Replace("  ", " ")

        ' Text made only of spaces is dropped; otherwise the block gets its leading ", ", which
        ' lets the return line concatenate it directly.
        If brickmould_nailfin_description.Replace(" ", "").Length = 0 Then
            brickmould_nailfin_description = ""
        Else
            brickmould_nailfin_description = ", " & brickmould_nailfin_description
        End If

        ''Frame Thickness
        If stileThickness.Replace(" ", "") <> "" Then
            ' Without a thickness the jamb size text stands alone, and it may itself be empty.
            FrameDescription = stileDescription & " x " & stileThickness
        Else
            FrameDescription = stileDescription
        End If

        ' GotEI records that a custom extension question was shown. NeedExtendedSillDims records
        ' that at least one of those extensions has a positive width that was written out.
        Dim GotEI As Boolean = False
        Dim NeedExtendedSillDims As Boolean = False

        ' The description string is only a presence marker; the printed value comes from the float
        ' width through dec2frac.
        If InteriorJambExtension_Description <> "" Then
            GotEI = True

            If InteriorJambExtension_Width > 0 Then
                NeedExtendedSillDims = True
                FrameDescription &= ", "
                If TranslateTo = DescriptionLanguage.French Then
                    FrameDescription &= "Extension de cadre intérieure = "
                Else
                    FrameDescription &= "Interior frame extension width = "
                End If

                FrameDescription &= dec2frac(InteriorJambExtension_Width, 6) & """"
            End If

        End If

        ' Mirrors the interior case with the exterior extension depth; when both are present,
        ' interior is written first.
        If ExteriorJambDepth <> "" Then
            GotEI = True

            If ExteriorJambExtensionWidth > 0 Then
                NeedExtendedSillDims = True
                FrameDescription &= ", "
                If TranslateTo = DescriptionLanguage.French Then
                    FrameDescription &= "Extension de cadre extérieure = "
                Else
                    FrameDescription &= "Exterior frame extension width = "
                End If

                FrameDescription &= dec2frac(ExteriorJambExtensionWidth, 6) & """"
            End If


        End If

        ' Reached only when a custom extension question was shown but no positive width was
        ' printed, so some extension wording still appears.
        If GotEI = True And NeedExtendedSillDims = False Then

            If SillExtensionWidth <> "" Then
                FrameDescription &= ", " & SillExtensionWidth

            ElseIf ExteriorJambExtension_Width <> "" Then
                FrameDescription &= ", " & ExteriorJambExtension_Width
            End If
        End If

        ' The separator before otherjambextension is written only when it has text. The brickmould
        ' block supplies its own leading comma.
        If otherjambextension <> "" Then FrameDescription &= ", " & otherjambextension
        Return FrameDescription & brickmould_nailfin_description

    End Function

    ''' <summary>
    ''' Returns the slider frame text in this order: jamb dimensions with extensions and materials,
    ''' the comma list of other answers, any anodized sill extension, then the brickmould and sill
    ''' block. The depth questions fill a JambDefinition during the scan, and Recalculate reconciles
    ''' them before any dimension is printed.
    ''' </summary>
    Private Function GenerateDescription_Frame2_Slider(ByVal oW As Window) As String
        Dim frameDescription As String = ""
        Dim jambDescription As String = ""
        Dim stileDescription As String = ""
        Dim stileThickness As String = ""
        Dim flagStileTypeAvailable As Boolean
        Dim stileSizes As String = ""
        Dim thresholdTypeDescription As String = ""
        Dim thresholdSizeDescription As String = ""
        Dim sweepDescription As String = ""
        Dim SillExtensionAddition As String = ""
        Dim LumaAddition As String = ""
        Dim finalDescription As String

        ' The depth fields and application methods are zeroed or emptied. The material strings
        ' start as Nothing, which VB's <> "" test treats the same as an empty string.
        Dim oJamb As JambDefinition
        oJamb.ExteriorExt = 0
        oJamb.BaseJamb = 0
        oJamb.InteriorExt = 0
        oJamb.overallDepth = 0
        oJamb.IsCustom = False
        oJamb.framethickness = 0

        oJamb.InteriorApplicationMethod = ""
        oJamb.ExteriorApplicationMethod = ""

        ' Holds the upper-cased answer backend name so the "UNANSWERED" test ignores case.
        Dim AnswerBackendName As String

        Dim dName As String
        Dim dValue As String

        If oW.QuestionGroups(qgFRAME) IsNot Nothing Then

            For Each oq As Question In oW.QuestionGroups(qgFRAME).Questions

                If oq IsNot Nothing Then
                    If oq.Visible = True Then
                        ' The custom depth values come from CurrentFloatValue and are read whether
                        ' or not an answer object exists.
                        If oq.BackendName = "Custom Jamb Overall Width" Then
                            oJamb.overallDepth = oq.CurrentFloatValue
                            oJamb.IsCustom = True
                        ElseIf oq.BackendName = "Custom Exterior Jamb Extension Depth" Then
                            oJamb.ExteriorExt = oq.CurrentFloatValue
                            oJamb.IsCustom = True
                        ElseIf oq.BackendName = "Custom Interior Jamb Extension Width" Then
                            oJamb.InteriorExt = oq.CurrentFloatValue
                            oJamb.IsCustom = True
                        End If
                        ' The base depth is read only from a chosen answer; if that is missing,
                        ' BaseJamb stays 0 and Recalculate may derive it.
                        If oq.BackendName = "Base Jamb Depth" Then
                            If oq.CurrentAnswer IsNot Nothing Then
                                oJamb.BaseJamb = oq.CurrentAnswer.FloatValue
                            End If
                        End If


                        ' Only questions with an answer object go on to produce text.
                        If oq.CurrentAnswer IsNot Nothing Then
                            AnswerBackendName = ""
                            AnswerBackendName = oq.CurrentAnswer.BackendName.ToUpper()

                            dValue = oq.CurrentAnswer.StringValue

                            dName = oq.DisplayName
                            ' Reset per answered question; only the brickmould cases set it, and
                            ' the comma tests read it for the same question.
                            flagStileTypeAvailable = False

                            Select Case AnswerBackendName
                                Case "UNANSWERED"

                                Case Else
                                    Select Case oq.BackendName

                                        ' The answer is stored as the exterior application method,
                                        ' not printed on its own. A later Luma exterior extension
                                        ' answer overwrites it.
                                        Case "Custom Exterior Jamb Extension Width"


                                            If TranslateTo = DescriptionLanguage.French Then
                                                dValue = TranslateValuetoFrench_Answer(dValue)
                                            End If
                                            oJamb.ExteriorApplicationMethod = dValue

                                        Case "Other Jamb Extension Width"
                                            ' Sets the overall depth and, if the base depth was
                                            ' already read, derives the interior extension; for
                                            ' example, 6.5 with base 4.5 gives 2. If the base
                                            ' comes later in the group, Recalculate fills
                                            ' InteriorExt instead.
                                            oJamb.overallDepth = oq.CurrentAnswer.FloatValue
                                            If oJamb.BaseJamb <> 0 Then
                                                oJamb.InteriorExt = oq.CurrentAnswer.FloatValue - oJamb.BaseJamb
                                            End If
                                        Case "Luma Exterior Frame Extension"
                                            ' A positive Luma value fixes the exterior extension
                                            ' material and application wording in the chosen
                                            ' language; zero or negative leaves the jamb
                                            ' untouched.
                                            If oq.CurrentAnswer.FloatValue > 0 Then
                                                oJamb.ExteriorExt = oq.CurrentAnswer.FloatValue
                                                If TranslateTo = DescriptionLanguage.French Then
                                                    oJamb.ExteriorExtensionMaterial = "Aluminium"
                                                    oJamb.ExteriorApplicationMethod = "Appliqué 3 côtés"
                                                Else
                                                    oJamb.ExteriorExtensionMaterial = "Aluminum"
                                                    oJamb.ExteriorApplicationMethod = "Applied 3 Sides"
                                                End If

                                            End If
                                        Case "Sill Extension Length"
                                            ' The test uses the untranslated answer text, which
                                            ' must equal "Custom" exactly.
                                            If dValue = "Custom" Then
                                                If frameDescription.Length > 0 And flagStileTypeAvailable = False Then
                                                    frameDescription &= ", "
                                                End If

                                                Dim SillExtensionLength As String = ""

                                                ' Any exception from the lookup is swallowed and
                                                ' leaves the length empty, so the text still ends
                                                ' with an empty value and a double-quote mark.
                                                Try
                                                    SillExtensionLength = CStr(oW.QuestionGroups(qgFRAME).Questions("Custom Sill Extension Length").CurrentFloatValue)
                                                Catch ex As Exception

                                                End Try

                                                If TranslateTo = DescriptionLanguage.French Then
                                                    frameDescription &= TranslateValuetoFrench_Question(dName) & " sur mesure = " & SillExtensionLength & """"
                                                Else
                                                    frameDescription &= "Custom " & dName & " = " & SillExtensionLength & """"
                                                End If

                                            End If

                                        Case "Luma Extension Material"
                                            oJamb.InteriorExtensionMaterial = dValue

                                        Case "Sill Finish"
                                            ' For a PVC sill, the finish is listed only when the
                                            ' anodized extension answer contains "Anodized";
                                            ' otherwise it is discarded. Other sill types go
                                            ' through the formatter like ordinary answers.
                                            If oW.QuestionGroups(qgFRAME).Questions("Sill Type").CurrentAnswerBackendName = "PVC Sill" Then
                                                If oW.QuestionGroups(qgFRAME).Questions("Anodized Sill Extension").CurrentAnswerBackendName.Contains("Anodized") Then
                                                    If TranslateTo = DescriptionLanguage.French Then
                                                        dValue = TranslateValuetoFrench_Answer(dValue)
                                                    End If
                                                    If frameDescription.Length > 0 And flagStileTypeAvailable = False Then
                                                        frameDescription &= ", "
                                                    End If
                                                    frameDescription &= dValue

                                                Else
                                                    dValue = ""
                                                End If
                                            Else
                                                GenerateDescription_QuestionFormatter(qgFRAME, oq.BackendName, dName, dValue, oq.CurrentAnswer.BackendName)
                                                If dValue <> "" Then

                                                    If TranslateTo = DescriptionLanguage.French Then
                                                        dValue = TranslateValuetoFrench_Answer(dValue)
                                                    End If

                                                    ' Joined with a space rather than a comma, so the
                                                    ' finish reads as part of the preceding item in the
                                                    ' list.
                                                    frameDescription &= " " & dValue

                                                End If
                                            End If
                                        Case "Sill Horn Length"
                                            ' Same pattern as the custom sill extension length: a
                                            ' failed lookup leaves the horn length empty.
                                            If dValue = "Custom" Then
                                                If frameDescription.Length > 0 And flagStileTypeAvailable = False Then
                                                    frameDescription &= ", "
                                                End If
                                                Dim strhornlength As String = ""

                                                Try
                                                    strhornlength = CStr(oW.QuestionGroups(qgFRAME).Questions("Sill w/Horn Length (tip to tip)").CurrentFloatValue)
                                                Catch ex As Exception

                                                End Try

                                                If TranslateTo = DescriptionLanguage.French Then
                                                    frameDescription &= TranslateValuetoFrench_Question(dName) & " sur mesure = " & strhornlength & """"
                                                Else
                                                    frameDescription &= "Custom " & dName & " = " & strhornlength & """"
                                                End If
                                            End If
                                        Case Else
                                            ' Non-empty formatted answers are routed by backend
                                            ' name either into jamb fields or dedicated pieces, or
                                            ' else into the comma list.
                                            GenerateDescription_QuestionFormatter(qgFRAME, oq.BackendName, dName, dValue, oq.CurrentAnswer.BackendName)
                                            If dValue <> "" Then


                                                If TranslateTo = DescriptionLanguage.French Then
                                                    dValue = TranslateValuetoFrench_Answer(dValue)
                                                End If

                                                Select Case oq.BackendName
                                                    ' The thickness comes from the answer's float value,
                                                    ' not its text, so it can be reprinted with dec2frac
                                                    ' after the jamb size.
                                                    Case "Frame Thickness"
                                                        oJamb.framethickness = oq.CurrentAnswer.FloatValue
                                                    Case qFRAMEJambDepth
                                                        stileSizes = dValue
                                                    ' The brickmould or nail fin answer and the
                                                    ' installation answer feed jambDescription, not
                                                    ' frameDescription.
                                                    Case "Brickmould or Nail Fin"
                                                        thresholdTypeDescription = dValue
                                                        flagStileTypeAvailable = True
                                                    Case "Brickmould Installation"
                                                        If TranslateTo = DescriptionLanguage.French Then
                                                            thresholdSizeDescription = dValue.Replace("Moulure à brique", "")
                                                        Else
                                                            thresholdSizeDescription = dValue.Replace("Brickmould", "")
                                                        End If

                                                        thresholdSizeDescription = thresholdSizeDescription.Replace("Moustiquaire ", "")
                                                        flagStileTypeAvailable = True
                                                    ' The answer's display name, translated for French,
                                                    ' is stored with its own leading comma.
                                                    Case "Sill Extended to sit brickmould"
                                                        If TranslateTo = DescriptionLanguage.French Then
                                                            sweepDescription = ", " & TranslateValuetoFrench_Answer(oq.CurrentAnswer.DisplayName)
                                                        Else
                                                            sweepDescription = ", " & oq.CurrentAnswer.DisplayName
                                                        End If
                                                        flagStileTypeAvailable = False
                                                    ' The doubled quote marks are VB escapes, so the
                                                    ' backend name being matched contains literal
                                                    ' double-quote characters.
                                                    Case "Interior PVC ""J"" Trim 3/4"""
                                                        If TranslateTo = DescriptionLanguage.French Then
                                                            LumaAddition = TranslateValuetoFrench_Question(dName)
                                                        Else
                                                            LumaAddition = dName
                                                        End If
                                                        LumaAddition &= " - " & dValue
                                                    ' Stored with a leading comma and placed after the
                                                    ' comma list in the final text.
                                                    Case "Anodized Sill Extension"
                                                        SillExtensionAddition = ", " & dValue
                                                    Case qFRAMEInteriorMaterial
                                                        ' For SeriesID 18, both jamb materials are blanked,
                                                        ' so neither is appended to the dimensions.
                                                        If oW.SeriesID = 18 Then
                                                            oJamb.InteriorMaterial = ""
                                                        Else
                                                            oJamb.InteriorMaterial = dValue
                                                        End If
                                                    Case qFRAMEExterialMaterial
                                                        If oW.SeriesID = 18 Then
                                                            oJamb.ExteriorMaterial = ""
                                                        Else
                                                            oJamb.ExteriorMaterial = dValue
                                                        End If
                                                    Case "Interior Jamb Extension Application Method"
                                                        oJamb.InteriorApplicationMethod = dValue
                                                    Case Else

                                                        If frameDescription.Length > 0 And flagStileTypeAvailable = False Then
                                                            frameDescription &= ", "
                                                        End If
                                                        frameDescription &= dValue
                                                End Select
                                            End If
                                    End Select
                            End Select
                        End If
                    End If
                End If
            Next

        End If

        ' Joined with single spaces even when pieces are empty; the double spaces left behind are
        ' collapsed next.
        jambDescription = thresholdTypeDescription & " " & thresholdSizeDescription & " " & sweepDescription
        If LumaAddition <> "" Then
            ' Rebuilds the same text with the trim wording appended, so the earlier assignment is
            ' replaced rather than extended.
            jambDescription = thresholdTypeDescription & " " & thresholdSizeDescription & " " & sweepDescription & ", " & LumaAddition
            jambDescription = jambDescription.Replace("  ", " ")
        End If

        jambDescription = jambDescription.Replace("  ", " ")

        ' Text that is only spaces is dropped; otherwise it gets a leading ", " because it is
        ' appended directly at the end.
        If jambDescription.Replace(" ", "").Length = 0 Then
            jambDescription = ""
        Else

            jambDescription = ", " & jambDescription
        End If

        Dim flagthickness As Boolean = False
        Dim HaveInteriorImpacts As Boolean = False
        ' Must run before RealOverall and BaseJamb are compared, so that any depth left at zero
        ' has been derived.
        oJamb.Recalculate()

        ' Equal values mean no extension adds depth. For example, base 4.5 with no other depth
        ' gives overallDepth 4.5, so only one dimension is printed.
        If oJamb.RealOverall = oJamb.BaseJamb Then

            stileDescription = dec2frac(oJamb.RealOverall, 6) & """"
            If oJamb.framethickness > 0 Then
                stileDescription = stileDescription & " x " & dec2frac(oJamb.framethickness, 6) & """"
            End If

            ' For SeriesID 18 with a base jamb of exactly 7.75, thermal-barrier wording is added
            ' in the chosen language; the same test repeats in the two-dimension branch.
            If oW.SeriesID = 18 Then

                If oJamb.BaseJamb = 7.75 Then

                    If TranslateTo = DescriptionLanguage.English Then
                        stileDescription &= " with Black Insulbar thermal barrier"
                    Else
                        stileDescription &= " avec barrière thermique Insulbar noire"
                    End If

                End If

            End If

        Else
            ' Prints the overall depth including the exterior extension, then the base depth. For
            ' example, base 4.5 with interior 2 and exterior 1 prints the dec2frac forms of 7.5
            ' and 4.5.
            stileDescription = dec2frac(oJamb.RealOverall, 6) & """, " & dec2frac(oJamb.BaseJamb, 6) & """"

            If oW.SeriesID = 18 Then
                If oJamb.BaseJamb = 7.75 Then

                    If TranslateTo = DescriptionLanguage.English Then
                        stileDescription &= " with Black Insulbar thermal barrier"
                    Else
                        stileDescription &= " avec barrière thermique Insulbar noire"
                    End If

                End If
            End If
            If oJamb.framethickness > 0 Then
                stileDescription = stileDescription & " x " & dec2frac(oJamb.framethickness, 6) & """"
            End If

            ' English puts the width before the material and "Interior Extension"; French puts
            ' "Extension Intérieure" first. Both end with the application method, which may be
            ' empty.
            If oJamb.InteriorExt > 0 Then

                Dim JambExtension As String = ""
                If TranslateTo = DescriptionLanguage.French Then
                    JambExtension = "Extension Intérieure " & oJamb.InteriorExtensionMaterial & " " & dec2frac(oJamb.InteriorExt, 6) & """ "
                Else
                    JambExtension = dec2frac(oJamb.InteriorExt, 6) & """ " & oJamb.InteriorExtensionMaterial & " Interior Extension "
                End If

                stileDescription = stileDescription & ", " & JambExtension & oJamb.InteriorApplicationMethod
            End If

            ' The exterior extension follows the interior one, with the same language-dependent
            ' word order.
            If oJamb.ExteriorExt > 0 Then



                If TranslateTo = DescriptionLanguage.French Then
                    stileDescription = stileDescription & ", Extension Extérieure " & oJamb.ExteriorExtensionMaterial & " " & dec2frac(oJamb.ExteriorExt, 6) & """ " & oJamb.ExteriorApplicationMethod
                Else
                    stileDescription = stileDescription & ", " & dec2frac(oJamb.ExteriorExt, 6) & """ " & oJamb.ExteriorExtensionMaterial & " Exterior Extension " & oJamb.ExteriorApplicationMethod
                End If

            End If
        End If


        ' The exterior material is appended before the interior material, after all dimensions and
        ' extensions.
        If oJamb.ExteriorMaterial <> "" Then
            stileDescription &= ", " & oJamb.ExteriorMaterial

        End If

        If oJamb.InteriorMaterial <> "" Then
            stileDescription &= ", " & oJamb.InteriorMaterial
        End If
        ' The comma list is joined only when it has text, so an empty list adds no separator.
        finalDescription = stileDescription
        If frameDescription.Length > 0 Then finalDescription &= ", " & frameDescription

        ' Both pieces already carry their own leading commas, so they are concatenated without a
        ' separator.
        finalDescription &= SillExtensionAddition & jambDescription

        ' Removes one trailing ", " left by the joins; the length check keeps a bare ", " from
        ' being cut to nothing.
        If finalDescription.EndsWith(", ") And finalDescription.Length > 2 Then
            finalDescription = finalDescription.Substring(0, finalDescription.Length - 2)
        End If

        Return finalDescription
    End Function

End Class
