Imports System

Imports ZALDETIA.CommonLibrary

Partial Public Class Description
    Inherits GeneratedScript_Description

#Region "Constants"
    'QUESTION GROUP constants

#End Region 'Const

#Region "Private Functions"

    ''' <summary>
    ''' Generates Unit Type Sub-Type
    ''' </summary>
    ''' <param name="ow">Active Window</param>
    ''' <returns>Description for Unit Type Sub-Type</returns>
    ''' <remarks></remarks>
    Private Function GenerateDescription_Unit_Addon_Operation(ByVal ow As Window) As String
        ' Returns either "" or the panel pattern wrapped as " (XO)". Any exception is
        ' swallowed, and then whatever rstring held at that point is returned.
        Dim rstring As String = "" 'Intialize empty string for return value
        Dim Screenside As String = ""
        Dim LumaSide As String = ""

        Try
            If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing Then
                If Not ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") Is Nothing Then
                    If Not ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer Is Nothing Then
                        Dim VOX1BN As String = ow.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer.BackendName

                        ' Maps the operating-panel answer to a pattern read in exterior view,
                        ' with X at the operating panel and O at a fixed one. For example,
                        ' "Left Operating Panel" gives "XO". Both center-operating-left and
                        ' center-operating-right give "OXO". An answer not listed here leaves
                        ' rstring empty.
                        Select Case VOX1BN
                            Case "Left Operating Panel (Exterior View)"
                                rstring = "XO"
                            Case "Right Operating Panel (Exterior View)"
                                rstring = "OX"
                            Case "Left Operating Panel (Exterior View 3LITE)"
                                rstring = "XOO"
                            Case "Right Operating Panel (Exterior View 3LITE)"
                                rstring = "OOX"
                            Case "Left & Right Operating Panels"
                                rstring = "XOX"
                            Case "Center Panel Operating Left", "Center Panel Operating Right"
                                rstring = "OXO"
                            Case "Center Panel Operating"
                                rstring = "OXXO"
                        End Select

                        ' The Brante fallback only runs when no pattern matched above. It
                        ' reads the screen answers instead of the panel answer. LEFT is tested
                        ' before RIGHT, so a value containing both gives "XO".
                        If ow.ProductType = ProductTypes.Brante Then   'Brante Fix
                            'IF STILL NOT ANSWERED IN BRANTE REVIEW LEFT/RIGHT PANEL QUESTIONS OUT
                            If ow.SeriesID = 1 Then        'default to Left/Right OX ELSE XO
                                ' For series 1 there is always a result: it falls back to "XO"
                                ' when Screen Side names neither side.
                                If rstring = "" Then
                                    Screenside = CSSharedFunctions.GetAnswerBackendName(ow, qgSCREEN, "Screen Side").ToUpper
                                    If Screenside.Contains("LEFT") Then
                                        rstring = "XO"
                                    ElseIf Screenside.Contains("RIGHT") Then
                                        rstring = "OX"
                                    Else
                                        rstring = "XO"
                                    End If
                                End If
                            ElseIf ow.SeriesID = 18 Then
                                ' For series 18, Screen Side is tried first and then Luma
                                ' Panel Setup. If neither names a side, rstring stays "" and
                                ' nothing is appended.
                                If rstring = "" Then
                                    LumaSide = CSSharedFunctions.GetAnswerBackendName(ow, qgSCREEN, "Screen Side").ToUpper
                                    If LumaSide.Contains("LEFT") Then
                                        rstring = "XO"
                                    ElseIf LumaSide.Contains("RIGHT") Then
                                        rstring = "OX"
                                    Else
                                        Screenside = CSSharedFunctions.GetAnswerBackendName(ow, qgSCREEN, "Luma Panel Setup").ToUpper
                                        If Screenside.Contains("LEFT") Then
                                            rstring = "XO"
                                        ElseIf Screenside.Contains("RIGHT") Then
                                            rstring = "OX"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The leading space and parentheses let the caller append this right
                        ' after the panel answer with no comma, for example "<panel answer>
                        ' (OX)".
                        If rstring <> "" Then 'Add parantheses around answer
                            rstring = " (" + rstring + ")"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        Return rstring
    End Function

    ''' <summary>
    '''Generates Unit Type Descriptions based on a single answer
    ''' </summary>
    ''' <param name="ow">Active Window</param>
    ''' <param name="QuestionName">Question</param>
    ''' <returns>Description for Unit Type</returns>
    ''' <remarks></remarks>
    Private Function GenerateDescription_Unit_SingleQuestion(ByVal ow As Window, ByVal QuestionName As String) As String
        ' Unlike the operating-panel lookup, this has no Try, so an exception reaching here
        ' goes to the caller.
        Dim rstring As String = "" 'Intialize empty string for return value

        If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing Then
            If Not ow.QuestionGroups(qgUNITTYPE).Questions(QuestionName) Is Nothing Then
                If Not ow.QuestionGroups(qgUNITTYPE).Questions(QuestionName).CurrentAnswer Is Nothing Then
                    Dim VOX1BN As String = ""
                    VOX1BN = ow.QuestionGroups(qgUNITTYPE).Questions(QuestionName).CurrentAnswer.BackendName.ToUpper()
                    Dim VOX1NS As String = ow.QuestionGroups(qgUNITTYPE).Questions(QuestionName).CurrentAnswer.StringValue
                    Dim TagDisplayName As String = ow.QuestionGroups(qgUNITTYPE).Questions(QuestionName).DisplayName

                    ' The formatter is called before VOX1NS is tested and used below. Keep
                    ' that order.
                    GenerateDescription_QuestionFormatter(qgUNITTYPE, ow.QuestionGroups(qgUNITTYPE).Questions(QuestionName).BackendName, TagDisplayName, VOX1NS, ow.QuestionGroups(qgUNITTYPE).Questions(QuestionName).CurrentAnswer.BackendName)

                    ' An answer with an empty string value yields "". In French the answer
                    ' goes through the answer translation.
                    If VOX1NS <> "" Then
                        If TranslateTo = DescriptionLanguage.French Then
                            rstring = TranslateValuetoFrench_Answer(VOX1NS)
                        Else
                            rstring = VOX1NS
                        End If
                    End If
                End If
            End If
        End If
        Return rstring

    End Function

    ''' <summary>
    '''Generates Unit Tag 
    ''' </summary>
    ''' <param name="ow">Active Window</param>
    ''' <returns>Description for Unit Tag</returns>
    ''' <remarks>TAG: </remarks>
    Private Function GenerateDescription_UnitTag(ByVal ow As Window) As String
        ' The tag is only read while the UnitTag question is visible. A hidden or missing
        ' question, or any exception, leaves "" and no prefix.
        Dim UnitTag As String = "" 'Intialize empty string for return value

        If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing Then
            Try 'TAG
                If Not ow.QuestionGroups(qgUNITTYPE).Questions("UnitTag") Is Nothing Then
                    If ow.QuestionGroups(qgUNITTYPE).Questions("UnitTag").Visible = True Then
                        UnitTag = ow.QuestionGroups(qgUNITTYPE).Questions("UnitTag").CurrentStringValue
                    End If
                End If
            Catch ex As Exception
                UnitTag = ""
            End Try
        End If
        ' The prefix is only added to a non-empty tag, so an empty tag never prints a bare
        ' "Tag : ".
        If UnitTag <> "" Then
            If TranslateTo = DescriptionLanguage.French Then
                UnitTag = "Identification : " + UnitTag 'Add prefix to answer
            Else
                UnitTag = "Tag : " + UnitTag 'Add prefix to answer
            End If
        End If

        Return UnitTag
    End Function

    ''' <summary>
    '''Generate Unit Type Descriptions
    ''' </summary>
    ''' <param name="ow">Active Window</param>
    ''' <returns>Description for Unit Type</returns>
    ''' <remarks>*UNIT TYPE*</remarks>
    Private Function GenerateDescription_Unit(ByVal ow As Window) As String
        ' Output follows the order of questions in the Unit Type group. Only visible questions
        ' with an answer are used.
        Dim rstring As String = "" 'Intialize empty string for return value

        'Verify that the Unit Type Question Group exists
        If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing Then
            Dim qu As Question 'Instantiate question object
            'Iterate through the Questions in the Question Group
            For Each qu In ow.QuestionGroups(qgUNITTYPE).Questions
                'Verify the current question exists, is visible, and has an answer 
                If Not qu Is Nothing AndAlso qu.Visible AndAlso Not qu.CurrentAnswer Is Nothing Then
                    Dim VOX1BN As String = "" 'Initialize the Answer Backendname as empty string
                    VOX1BN = qu.CurrentAnswer.BackendName.ToUpper 'Set the answer Backendname to the VOX1BN variable in uppercase
                    Dim VOX1NS As String = qu.CurrentAnswer.StringValue 'Pull the answer's translatable string value into the VOX1NS variable
                    Dim TagDisplayName As String = qu.DisplayName 'Pull the display name into the TagDisplayName variable
                    Select Case VOX1BN
                        ' The compare is against the upper-cased backend name, so "Unanswered"
                        ' in any casing is skipped.
                        Case "UNANSWERED"
                            Continue For
                        Case Else
                            'Call the formatting assistance function
                            GenerateDescription_QuestionFormatter(qgUNITTYPE, qu.BackendName, TagDisplayName, VOX1NS, qu.CurrentAnswer.BackendName)
                            ' Answers whose string value is empty are skipped entirely,
                            ' including the operating-panel pattern added below.
                            If VOX1NS <> "" Then
                                If qu.BackendName = "Mulling Construction Method" AndAlso ow.ProductType = ProductTypes.Finestra Then
                                    'Don't generate description for Finestra mulling.  This goes to the Finestra hardware description.
                                ElseIf qu.BackendName = "Toplite Installation" Then
                                    If rstring.Length > 0 Then rstring += ", "
                                    'Determine if the toplite is to be installed
                                    If qu.CurrentAnswerBackendName.ToUpper.Contains("KNOCKED") Then
                                        'If not intalled, the language for no toplite is not consistent with the rest of the descriptions
                                        If TranslateTo = DescriptionLanguage.French Then
                                            ' A knocked-down toplite prints a fixed phrase
                                            ' instead of the answer text.
                                            rstring += "Imposte Non Installée"
                                        Else
                                            rstring += "Toplite Not Installed"
                                        End If
                                    Else
                                        'if the topite is to be installed, create the Toplite description.
                                        If TranslateTo = DescriptionLanguage.French Then
                                            ' The "e" appended to the translated answer makes it
                                            ' agree with the feminine "Imposte", as in "Imposte
                                            ' Non Installée".
                                            rstring += "Imposte " + TranslateValuetoFrench_Answer(VOX1NS) + "e"
                                        Else
                                            rstring += "Toplite " + VOX1NS 'Add prefix to answer
                                        End If
                                    End If
                                ElseIf qu.BackendName = "Template Required" Then
                                    ' A comma is only added once something is already in
                                    ' rstring, so the text never starts with ", ".
                                    If rstring.Length > 0 Then rstring += ", "
                                    If TranslateTo = DescriptionLanguage.French Then
                                        rstring += "Gabarit Requis : " + TranslateValuetoFrench_Answer(VOX1NS) 'Add prefix to answer
                                    Else
                                        rstring += "Template Required : " + VOX1NS 'Add prefix to answer
                                    End If
                                ElseIf qu.BackendName = "Mulling Construction Method" Then
                                    ' Only the continuous-structural method carries the
                                    ' aluminium post shape. Every other mulling answer prints
                                    ' as-is.
                                    If qu.CurrentAnswer.BackendName = "Continuous-Structural" Then
                                        If rstring.Length > 0 Then rstring += ", "
                                        Dim AP As Question = CSSharedFunctions.GetQuestion(ow, qgUNITTYPE, "Aluminium Post Shape")
                                        Dim AlumMullShape As String = ""
                                        ' A missing post shape question or answer leaves
                                        ' AlumMullShape as "", so nothing is inserted.
                                        If Not AP Is Nothing AndAlso AP.CurrentAnswer IsNot Nothing Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                ' French translates the answer's backend name, while
                                                ' English uses its display name.
                                                AlumMullShape = TranslateValuetoFrench_Answer(AP.CurrentAnswer.BackendName) + " "
                                            Else
                                                AlumMullShape = AP.CurrentAnswer.DisplayName + " "
                                            End If
                                        End If
                                        If TranslateTo = DescriptionLanguage.French Then
                                            Dim FrenchDescString As String = TranslateValuetoFrench_Answer(VOX1NS)
                                            ' The shape goes right after "Poteau " in the
                                            ' translated text, for example "Poteau <shape>
                                            ' <rest>". If the translation has no "Poteau ", the
                                            ' shape is dropped.
                                            FrenchDescString = FrenchDescString.Replace("Poteau ", "Poteau " + AlumMullShape)
                                            rstring += FrenchDescString 'Add prefix to answer
                                        Else
                                            ' In English the shape is placed in front of the
                                            ' answer, with its trailing space added above.
                                            rstring += AlumMullShape + VOX1NS 'Add prefix to answer
                                        End If
                                    Else
                                        If rstring.Length > 0 Then rstring += ", "
                                        If TranslateTo = DescriptionLanguage.French Then
                                            rstring += TranslateValuetoFrench_Answer(VOX1NS) 'Add prefix to answer
                                        Else
                                            rstring += VOX1NS
                                        End If
                                    End If
                                ElseIf qu.BackendName = "Demo Door" Then
                                    ' These compares are on the raw backend name, so they are
                                    ' case-sensitive. "No" prints nothing, "Yes" prints "with
                                    ' POP", and any other answer prints "without POP".
                                    If qu.CurrentAnswer.BackendName <> "No" Then
                                        If rstring.Length > 0 Then rstring += ", "
                                        If qu.CurrentAnswer.BackendName = "Yes" Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                rstring += "Démo avec " + "POP" 'Add prefix to answer
                                            Else
                                                rstring += "Demo with " + "POP" 'Add prefix to answer
                                            End If
                                        Else
                                            If TranslateTo = DescriptionLanguage.French Then
                                                rstring += "Démo sans " + "POP" 'Add prefix to answer
                                            Else
                                                rstring += "Demo without " + "POP" 'Add prefix to answer
                                            End If
                                        End If
                                    End If
                                Else
                                    If rstring.Length > 0 Then rstring += ", "
                                    If TranslateTo = DescriptionLanguage.French Then
                                        rstring += TranslateValuetoFrench_Answer(VOX1NS) 'Add prefix to answer
                                    Else
                                        rstring += VOX1NS 'Add prefix to answer
                                    End If
                                End If
                                ' The operating-panel pattern is appended directly after the
                                ' panel answer, so the two read as one entry.
                                If qu.BackendName = "Operating Panel (Exterior View)" Then rstring += GenerateDescription_Unit_Addon_Operation(ow) 'Door Type Sub-Type
                            End If
                    End Select
                End If
            Next
        End If
        Return rstring

    End Function

    ''' <summary>
    '''Generate Overall Tip to Tip Size
    ''' </summary>
    ''' <param name="SourceCommon">Active VSA Common</param>
    ''' <returns>Description for Overall Tip-to-Tip Size to the 1/64th</returns>
    ''' <remarks>*UNIT TYPE*</remarks>
    Private Function GenerateDescription_OverallTipToTipSize(ByVal SourceCommon As VSACommon, Optional ByVal DescriptionMode As HingeDescriptionType = HingeDescriptionType.CompleteUnit) As String
        ' Only CompleteUnit and Brickmould modes produce a size. Any other mode returns "",
        ' because BrickString is also only set inside that block.
        Dim rstring As String = "" 'Intialize empty string for return value
        Dim SlabOnlyString As String = ""
        Dim BrickString As String = ""
        Dim HasInswing As Boolean = False 'Instantiate True/False Inswing group
        Dim UseTips As Boolean = False 'Instantiate True/False Use Tips to Determine Frame Size

        If DescriptionMode = HingeDescriptionType.CompleteUnit Or DescriptionMode = HingeDescriptionType.Brickmould Then
            Dim Frame_width As Single = 0.0 'Initialize width variable
            Dim Frame_Height As Single = 0.0 'Initialize height variable

            If UseTips = True Then
                For Each ws As Windowset In SourceCommon.WindowSets
                    If Not ws.Dimensions("Overall Frame Width") Is Nothing AndAlso ws.Dimensions("Overall Frame Width").Value > Frame_width Then Frame_width = ws.Dimensions("Overall Frame Width").Value
                    If Not ws.Dimensions("Overall Frame Height") Is Nothing Then Frame_Height += ws.Dimensions("Overall Frame Height").Value
                    If GetCurrentAnswerDisplayName(ws.Windows(0), qgUNITTYPE, "Swing Orientation").ToUpper = "INSWING" Then HasInswing = True 'Set variable to true, if unit is Inswing
                Next
            Else
                ' The size is the largest EndX and the largest EndY over all windows in the
                ' common, not the size of one window.
                For Each w As Window In SourceCommon.Windows
                    If w.EndX > Frame_width Then Frame_width = w.EndX
                    If w.EndY > Frame_Height Then Frame_Height = w.EndY
                Next
            End If

            ' With brickmould, each dimension becomes the larger of the frame extent and any
            ' window's brickmould tip-to-tip value.
            If doesWindowHasBrickMould(SourceCommon) = True Then 'Verify there is a brickmold
                ' Both values start at the frame extent, so the brickmould size can never come
                ' out smaller than the frame. For example, a 35.5 frame width with a 38
                ' brickmould tip gives 38.
                Dim BrickTipWidth As Single = Frame_width 'Instantiate Brickmould Tip-to-Tip Width variable
                Dim BrickTipHeight As Single = Frame_Height 'Instantiate Brickmould Tip-to-Tip Height variable

                ' An exception, such as a window without the Frame group, stops the scan. The
                ' largest values found so far are kept.
                Try
                    If Not SourceCommon Is Nothing Then
                        'Iterate through the Windowset collection
                        For Each ws As Windowset In SourceCommon.WindowSets
                            If Not ws Is Nothing Then
                                'Iterate through Windows in Windowset collection
                                For Each w As Window In ws.Windows
                                    If Not w Is Nothing Then
                                        If w.QuestionGroups(qgFRAME).Questions("Brickmould Width (tip to tip)").CurrentFloatValue > BrickTipWidth Then 'Verify if the Brickmould Width (tip-to-tip) is greater than the brickmould width variable
                                            BrickTipWidth = w.QuestionGroups(qgFRAME).Questions("Brickmould Width (tip to tip)").CurrentFloatValue 'Set the brickmould width variable to the brickmould width (tip-to-tip)
                                        End If
                                        If w.QuestionGroups(qgFRAME).Questions("Brickmould Height (tip to tip)").CurrentFloatValue > BrickTipHeight Then 'Verify whether the Brickmould Height (tip-to-tip) is greater than the brickmould height variable
                                            BrickTipHeight = w.QuestionGroups(qgFRAME).Questions("Brickmould Height (tip to tip)").CurrentFloatValue 'Set the brickmould height variable to the Brickmould Height (tip-to-tip)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
                ' Because of the starting values, these only leave the frame size in place
                ' when both are 0.
                If BrickTipWidth > 0.0 Then Frame_width = BrickTipWidth 'If the brickmould width is greater than zero, then set the width (tip-to-tip) to the brickmould width(tip-to-tip) variable
                If BrickTipHeight > 0.0 Then Frame_Height = BrickTipHeight 'If the brickmould height is greater than zero, then set the height(tip-to-tip) to the brickmould height(tip-to-tip) variable

                'Determine whether language is English or French if the product type is brickmould
                If TranslateTo = DescriptionLanguage.French Then
                    BrickString = " avec moulure à brique" 'If the language is French, set string to French description of brickmould
                Else
                    BrickString = " with brickmould" 'If the language is English, set string to English description of brickmould
                End If
            End If

            ' 0.015625 is 1/64, so the size is rounded to the nearest 1/64 inch. For example,
            ' 35.51 becomes 35 + 33/64, since 0.51 × 64 = 32.64 rounds to 33.
            rstring += ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(Frame_width, 0.015625!, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) + """"
            ' The height is joined as `W"x H"`, with no space before the x.
            rstring += "x "
            rstring += ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(Frame_Height, 0.015625!, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) + """"
        End If

        If DescriptionMode <> HingeDescriptionType.CompleteUnit Then SlabOnlyString = ""
        ' The brickmould phrase always comes after the height.
        Return rstring & BrickString
    End Function
    ''' <summary>
    '''Generate Hardware Descriptions
    ''' </summary>
    ''' <param name="oW">Active Window</param>
    ''' <param name="SidelitePanel">An optional window that repersents an "attached" sidelite.</param>
    ''' <param name="DescriptionMode">This can be "Complete Unit", "FrameOnly", or "Slab Only".</param>
    ''' <returns>Description for Hardware</returns>
    ''' <remarks>*HARDWARE*</remarks>
    Private Function GenerateDescription_Hardware(ByVal oW As Window, Optional ByVal SidelitePanel As Window = Nothing, Optional ByVal DescriptionMode As HingeDescriptionType = HingeDescriptionType.CompleteUnit) As String

        Dim rstring As String = ""

        'Makes sure panel is needed
        If Not GenerateDescription_IsPanelNeeded(oW) Then
            ' When no panel is needed, no hardware text is produced at all.
            Return ""
        End If

        'Verifies the hardware question group exists
        If Not oW.QuestionGroups(qgHARDWARE) Is Nothing Then
            Dim qu As Question
            'Iterate through the questions in the hardware question group
            For Each qu In oW.QuestionGroups(qgHARDWARE).Questions
                'Verifies that the question is not nothing
                If Not qu Is Nothing Then
                    'Verifies the question is visible
                    If qu.Visible Then
                        Dim Pre_Value As Boolean = True                     'Initalize boolean value
                        ' Text questions and the "Keyed Alike with" numeric question are
                        ' printed here from their current value. They then skip the answer
                        ' handling below.
                        Select Case qu.QuestionType                         'determines questiontype
                            'text QUESTION!
                            Case QuestionTypes.Text                         'In case question is of type Text
                                If rstring.Length > 0 Then rstring += ", "
                                If TranslateTo = DescriptionLanguage.French Then
                                    ' A text question prints its float value with an inch
                                    ' mark, not its text.
                                    rstring += TranslateValuetoFrench_Question(qu.DisplayName) + " = " + qu.CurrentFloatValue.ToString + """"    'Add prefix to answer
                                Else
                                    rstring += qu.DisplayName + " = " + qu.CurrentFloatValue.ToString + """"    'Add prefix to answer
                                End If
                                Pre_Value = False
                                'Numeric QUESTION!
                            Case QuestionTypes.FreeNumeric
                                ' Other numeric questions keep Pre_Value True and go through
                                ' the answer handling below if they have an answer.
                                If qu.BackendName = "Keyed Alike with" Then
                                    If rstring.Length > 0 Then rstring += ", "
                                    If TranslateTo = DescriptionLanguage.French Then
                                        rstring += TranslateValuetoFrench_Question(qu.DisplayName) + " : " + qu.CurrentStringValue.ToString    'Add prefix to answer
                                    Else
                                        rstring += qu.DisplayName + " : " + qu.CurrentStringValue.ToString    'Add prefix to answer
                                    End If
                                    Pre_Value = False
                                End If
                        End Select

                        If Not qu.CurrentAnswer Is Nothing Then
                            Dim VOX1BN As String = ""
                            VOX1BN = qu.CurrentAnswer.BackendName.ToUpper
                            Dim VOX1NS As String = qu.CurrentAnswer.StringValue
                            Dim TagDisplayName As String = qu.DisplayName

                            If Pre_Value = True Then

                                Select Case VOX1BN
                                    Case "UNANSWERED"
                                        ' Moves to the next hardware question, skipping any
                                        ' hinge text for this one as well.
                                        Continue For
                                    Case Else
                                        ' In FrameOnly mode this only skips the formatter for
                                        ' the slider handle height. Its answer is still
                                        ' printed below.
                                        If DescriptionMode = HingeDescriptionType.FrameOnly AndAlso qu.BackendName = "Slider Handle Height" Then
                                            'Do nothing
                                        Else
                                            GenerateDescription_QuestionFormatter(qgHARDWARE, qu.BackendName, TagDisplayName, VOX1NS, qu.CurrentAnswer.BackendName)

                                        End If

                                        'Dealing with Bore Answers for Slab Only.
                                        If DescriptionMode = HingeDescriptionType.SlabOnly And oW.ProductType = ProductTypes.Finestra Then
                                            Select Case qu.BackendName
                                                Case "Bore Height", "Bore Backset", "Custom Bore Height", "Bore Requirements", "Deadbolt diameter", "Other Deadbolt Diameter"
                                                    VOX1NS = ""
                                            End Select
                                        End If

                                        Select Case qu.BackendName
                                            Case "Lock Color"
                                                GenerateDescription_Hardware_HandleColor(oW, qu, VOX1NS)
                                            Case "Cut Panel Handle"
                                                ' Removes the not-cut wording. If that was the whole
                                                ' answer, nothing is printed for it.
                                                VOX1NS = VOX1NS.Replace("Handle Not Cut", "")
                                        End Select

                                        If VOX1NS <> "" Then
                                            Dim isSpecialCase As Boolean = False
                                            Select Case qu.BackendName
                                                ' Lock type, lock color and keyed option get no
                                                ' comma before them, only the space below.
                                                ' Consecutive lock entries therefore run on as "Lock
                                                ' Type = A Lock Color = B".
                                                Case "Lock Type", "Lock Color", "Keyed Option"
                                                    isSpecialCase = True
                                            End Select
                                            If isSpecialCase = False Then
                                                If rstring.Length > 0 Then rstring += ","
                                            End If


                                            ' Adds the space after a separator. The first entry
                                            ' gets none.
                                            If rstring.Length > 0 Then rstring += " "
                                            If TranslateTo = DescriptionLanguage.French Then
                                                ' An empty display name prints the answer alone,
                                                ' without the " = " label.
                                                If TagDisplayName <> "" Then
                                                    rstring += TranslateValuetoFrench_Question(TagDisplayName) + " = " + TranslateValuetoFrench_Answer(VOX1NS) 'Add prefix to answer
                                                Else
                                                    rstring += TranslateValuetoFrench_Answer(VOX1NS) 'Add prefix to answer
                                                End If
                                            Else
                                                If TagDisplayName <> "" Then
                                                    rstring += TagDisplayName + " = " + VOX1NS 'Add prefix to answer
                                                Else
                                                    rstring += VOX1NS 'Add prefix to answer
                                                End If
                                            End If
                                        End If
                                        ' Sidelite hinge text follows the hinge entry. It is
                                        ' added even when the hinge answer itself printed
                                        ' nothing.
                                        If qu.BackendName = "Hinge Type" Then
                                            Dim hinges As String = ""
                                            If Not SidelitePanel Is Nothing Then
                                                ' For this configuration, the hinges on the given
                                                ' sidelite win. Otherwise the text from the last
                                                ' Finestra window in the parent common other than
                                                ' SidelitePanel is used. The loop does not exclude
                                                ' oW itself.
                                                If oW.ProductConfiguration = ProductConfigurations.TSW_MSW_MH Then
                                                    Dim MsW As String = ""
                                                    Dim TSW As String = ""
                                                    MsW = GenerateDescription_HardwareSidelite(SidelitePanel, "Hinges on Sidelite")
                                                    ' An exception stops the search and keeps the TSW
                                                    ' text found so far.
                                                    Try
                                                        For Each sub_side As Window In oW.ParentCommon.Windows
                                                            If sub_side.ProductType = ProductTypes.Finestra And (Not sub_side.Equals(SidelitePanel)) Then
                                                                TSW = GenerateDescription_HardwareSidelite(sub_side, "Hinges on Sidelite")
                                                            End If
                                                        Next
                                                    Catch ex As Exception
                                                    End Try

                                                    If MsW <> "" Or TSW <> "" Then
                                                        If MsW <> "" Then
                                                            hinges = MsW
                                                        Else
                                                            hinges = TSW
                                                        End If
                                                    End If
                                                Else
                                                    hinges = GenerateDescription_HardwareSidelite(SidelitePanel, "Hinges on Sidelite")
                                                End If
                                                ' The separator is only added when there is hinge
                                                ' text, so an empty result appends nothing.
                                                If hinges <> "" Then
                                                    hinges = ", " + hinges
                                                End If
                                            End If
                                            rstring = rstring + hinges
                                        End If
                                End Select
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return rstring
    End Function

#End Region 'Private Functions

End Class
