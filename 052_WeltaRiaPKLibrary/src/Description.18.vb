' Builds the text pieces of a product description for a window set: the name-and-series block with
' its dimension lines, a unit tag label and an operation/venting suffix. The main builder walks
' the set's windows to collect the series name, unit type, client group and slider sizes. It then
' rewrites the unit name, the series and finally the assembled text with replacement pairs read
' from the attributes table, keyed on the last window's client group, unless a client bypass entry
' or a series 6 rule turns this off. TranslateTo picks English or French on each call. The two
' operation/venting builders share one splitter and term replacer that turn short codes into full
' wording.
Imports WeltaRia

Partial Public Class Description
    Inherits GeneratedScript_Description

    ''' <summary>
    ''' Returns the series name, optional shape, door swing and display name on one line, then a new
    ''' line with the dimension text. CompleteUnit and FrameOnly keep the dimension line and other
    ''' modes drop it. SliderMode returns only the series name and the dimension line. Most
    ''' per-window values are overwritten on each pass of the window loop, so the last window
    ''' decides them.
    ''' </summary>
    Private Function GenerateDescription_Name_and_Series(ByVal ocommon As VSACommon, ByVal ows As Windowset, Optional ByVal SliderMode As Boolean = False, Optional ByVal DescriptionMode As HingeDescriptionType = HingeDescriptionType.CompleteUnit) As String
        Dim Result As String = ""
        Dim EntrywayPrefix As String = ""
        Dim Transom_SeriesName As String = ""
        Dim Transom_PanelTreatment As String = ""
        Dim DoorSwingOperation As String = ""
        Dim Transom_UnitType As String = ""
        Dim Transom_Shape As String = ""
        Dim Transom_dimension1 As String = ""
        Dim Product_Dimension1 As String = ""
        Dim SlidingDoorDimensionString As String = ""
        Dim SliderOverhangSeriesName As String = ""

        ' This starting value is replaced on every pass of the loop below, so it only survives
        ' when the set has no windows.
        Transom_SeriesName = ocommon.Series
        Dim counter As Integer = 0
        Dim PreProcessedUnitName As String = ""
        Dim Transom_dimension2 As String = ""
        Dim tmppk As String = ""
        Dim ClientID As String = ""
        ' If the lookup fails, ClientID stays empty. The client-specific suffix is then never
        ' added and the bypass dictionary is never loaded.
        Try
            'We want to save a reference to our clientID.
            ClientID = GetClientID()
        Catch ex As Exception

        End Try
        For Each curWindow As Window In ows.Windows
            Transom_UnitType = GetCurrentAnswerDisplayName(curWindow, qgUNITTYPE, "Product Branding")
            Transom_SeriesName = curWindow.CurrentTemplates.SeriesBackendName
            Transom_dimension1 = ows.DisplayName

            '------------------ SLIDER CHANGES -------------------------------------------------
            'CR#28658 name and series is now the more general function so we can use of this to 
            'control the series and names generated from sliders.
            'BUT REMEMBER that this function is called when configuring after finish config where
            'things are defaults from catalog

            tmppk = CSSharedFunctions.GetClientGroup(curWindow)
            PreProcessedUnitName = ows.Name            'CR#50961 for slider descriptions changes back to WS.Name


            Transom_SeriesName = Transom_SeriesName.Replace("Gold Entranceways", "Structura").Replace("Platinum Entranceways", "Sophistica")
            ' The name is kept before the frame material answer can replace it, so that it can be
            ' put back in front of that answer below.
            Dim savedtransomseriesname As String = Transom_SeriesName

            'Slider ---- need to get the overridename key from the database
            If SliderMode = True Then
                ' The override comes from the generic "Garden" key. It is used after the loop only
                ' for series 6, 2 and 23, where it replaces the "Select", "Sélect" or "Prima"
                ' words.
                SliderOverhangSeriesName = GenerateDescription_Generic("Garden", curWindow)
            End If

            'ROMA Series, Split Transom Name and Series name for the frames
            If ows.BaseProductType = ProductTypes.Entranceway AndAlso curWindow.QuestionGroups(qgFRAME) IsNot Nothing Then
                ' The transom frame material answer replaces the series name only when the
                ' question exists, is visible and has an answer.
                If curWindow.QuestionGroups(qgFRAME).Questions("Transom Frame Material") IsNot Nothing AndAlso
                   curWindow.QuestionGroups(qgFRAME).Questions("Transom Frame Material").Visible AndAlso
                   curWindow.QuestionGroups(qgFRAME).Questions("Transom Frame Material").CurrentAnswer IsNot Nothing Then
                    'MMS-104304 Changed the way we calculate for Transom / MUlled. If visible and Answer exists, it will display.
                    If Me.TranslateTo = DescriptionLanguage.French Then
                        Transom_SeriesName = TranslateValuetoFrench_Answer(curWindow.QuestionGroups(qgFRAME).Questions("Transom Frame Material").CurrentAnswer.DisplayName)
                    Else
                        Transom_SeriesName = curWindow.QuestionGroups(qgFRAME).Questions("Transom Frame Material").CurrentAnswer.DisplayName
                    End If

                End If
                ' For example, saved "S" and answer "Oak" give "S Oak". An answer that already
                ' contains "S" is kept as it is. When no answer was taken, the name still equals
                ' the saved one and nothing changes.
                If Not Transom_SeriesName.Contains(savedtransomseriesname) Then
                    Transom_SeriesName = savedtransomseriesname & " " & Transom_SeriesName
                End If
            End If

            'Choice of names based on window type or client -------------------------------------------------
            '------------------------------------------------------------------------------------------------
            Select Case ClientID.ToUpper
                ' The suffix cannot pile up across windows, because the series name is reset from
                ' the window's templates at the top of each pass.
                Case "C1220", "C1229"
                    If curWindow.SeriesID = 19 Or curWindow.SeriesID = 24 Then
                        'Change the series if necessary.
                        If TranslateTo = DescriptionLanguage.French Then
                            Transom_SeriesName &= " Hybride"
                        Else
                            Transom_SeriesName &= " Hybrid"
                        End If
                    End If

            End Select

            'MMSINC-1153: Add dimension information to model name for slider products
            Try
                ' Only sliding products get a call size and a custom-size qualifier. Any exception
                ' here is swallowed, and the strings keep their earlier values.
                If curWindow.ProductType = ProductTypes.SidelightSliding Or curWindow.ProductType = ProductTypes.SlidingDoor Or curWindow.ProductType = ProductTypes.SlidingScreenDoorSelect Then
                    'MMSINC-1360: Call generic description function
                    SlidingDoorDimensionString = GenerateDescriptionSliderCallSize(curWindow)

                    Dim bIsHeightCustom As Boolean = False
                    Dim bIsWidthCustom As Boolean = False

                    ' Width counts as custom only when its backend name, upper-cased and with
                    ' spaces removed, equals "CUSTOM". Height only needs to contain that word.
                    If curWindow.Dimensions("Call Width") IsNot Nothing AndAlso
                                    curWindow.Dimensions("Call Width").CurrentAnswer IsNot Nothing AndAlso
                                    curWindow.Dimensions("Call Width").CurrentAnswerBackendName.ToUpper().Replace(" ", "") = "CUSTOM" Then
                        bIsWidthCustom = True
                    End If

                    If curWindow.Dimensions("Call Height") IsNot Nothing AndAlso
                                    curWindow.Dimensions("Call Height").CurrentAnswer IsNot Nothing AndAlso
                                    curWindow.Dimensions("Call Height").CurrentAnswerBackendName.ToUpper().Replace(" ", "").Contains("CUSTOM") Then
                        bIsHeightCustom = True
                    End If

                    ' For example, both custom gives " (Custom Width and Height)" in English and "
                    ' (Largeur et Hauteur sur mesure)" in French. Width only gives " (Custom
                    ' Width)". This qualifier is never cleared, so a custom window earlier in the
                    ' loop keeps it set.
                    If bIsHeightCustom = True Or bIsWidthCustom = True Then
                        Transom_dimension2 = " ("
                        If Me.TranslateTo = DescriptionLanguage.French Then
                            If bIsWidthCustom = True Then
                                Transom_dimension2 &= "Largeur"
                            End If

                            If bIsHeightCustom = True Then
                                If bIsWidthCustom = True Then
                                    Transom_dimension2 &= " et "
                                End If
                                Transom_dimension2 &= "Hauteur"
                            End If
                            Transom_dimension2 &= " sur mesure)"
                        Else
                            Transom_dimension2 = " (Custom "
                            If bIsWidthCustom = True Then
                                Transom_dimension2 &= "Width"
                            End If

                            If bIsHeightCustom = True Then
                                If bIsWidthCustom = True Then
                                    Transom_dimension2 &= " and "
                                End If
                                Transom_dimension2 &= "Height"
                            End If
                            Transom_dimension2 &= ")"
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        Next

        'Replacement
        Dim strSQL As String = "select attr1,attrvalue from attributes where groupid = 143 and attr2 = '" & Replace(tmppk, "'", "''") & "' and attr3 = 'Replacement'"
        Dim dtResults As DataTable = Nothing
        ' The replacement rows are attr1/attrvalue pairs for the client group of the last window,
        ' with single quotes in that group doubled inside the query text.
        FillAttributeDataset(strSQL, dtResults)
        Dim bypassRoma As Boolean = False
        ' For series 6, these client-group conditions turn off both replacement passes, the one
        ' before assembly and the one after.
        If (ows.SeriesID = 6 And tmppk = "HOME") Then
            bypassRoma = True
        End If
        If (ows.SeriesID = 6 And tmppk = "RONA" And Transom_UnitType.ToUpper = "STANDARD") Then
            bypassRoma = True
        End If
        Dim BypassDic As Dictionary(Of String, String) = New Dictionary(Of String, String)

        If ClientID <> "" Then
            ' The bypass dictionary maps a term to a value. A replacement row is skipped only when
            ' its attr1 is a key whose value exactly equals the row's attrvalue.
            ProductTreeFilter_LoadBypassDictionnary(ClientID, BypassDic)
        End If
        If bypassRoma = False Then
            For Each eachrow As DataRow In dtResults.Rows
                If eachrow IsNot Nothing Then
                    Dim SkipFilter As Boolean = False
                    If BypassDic.ContainsKey(eachrow(0).ToString) AndAlso BypassDic.Item(eachrow(0).ToString) = eachrow(1).ToString Then
                        SkipFilter = True
                    End If
                    If SkipFilter = False Then
                        ' The two names are rewritten in opposite directions. For a row ("A","B"),
                        ' the unit name "B door" becomes "A door", while the series "A" becomes
                        ' "B". Rows apply in order, so each row sees the result of the earlier
                        ' ones.
                        PreProcessedUnitName = PreProcessedUnitName.Replace(eachrow(1), eachrow(0))
                        Transom_SeriesName = Transom_SeriesName.Replace(eachrow(0), eachrow(1))
                    End If
                End If
            Next
        End If


        'Adjust series name
        If (ows.SeriesID = 19 And Transom_UnitType.ToUpper = "NUANCE") Then
            ' When the unit type is NUANCE, these series IDs overwrite the whole series name with
            ' fixed text. This discards the frame material, the client suffix and the replacements
            ' applied above.
            If Me.TranslateTo = DescriptionLanguage.French Then
                Transom_SeriesName = "Nuance Hybride"
            Else
                Transom_SeriesName = "Nuance Hybrid"
            End If
        ElseIf (ows.SeriesID = 24 And Transom_UnitType.ToUpper = "NUANCE") Then
            If Me.TranslateTo = DescriptionLanguage.French Then
                Transom_SeriesName = "Nuance Hybride 2023"
            Else
                Transom_SeriesName = "Nuance Hybrid 2023"
            End If
        ElseIf (ows.SeriesID = 23 And Transom_UnitType.ToUpper = "NUANCE") Then
            If Me.TranslateTo = DescriptionLanguage.French Then
                Transom_SeriesName = "Nuance Sélect 2023"
            Else
                Transom_SeriesName = "Nuance Select 2023"
            End If
        ElseIf (ows.SeriesID = 6 And Transom_UnitType.ToUpper = "NUANCE") Then
            If Me.TranslateTo = DescriptionLanguage.French Then
                Transom_SeriesName = "Nuance Sélect"
            Else
                Transom_SeriesName = "Nuance Select"
            End If
        End If

        If Me.TranslateTo = DescriptionLanguage.French Then
            ' Both names are translated through the window-set table, and the second argument is
            ' passed through as given.
            PreProcessedUnitName = TranslateValuetoFrench_WindowSets(PreProcessedUnitName, 2)
            Transom_dimension1 = TranslateValuetoFrench_WindowSets(Transom_dimension1, 3)
        End If

        'CR#50961 If a slider override exists use that instead of simply preprocessed unit name
        If ows.SeriesID = 6 AndAlso SliderOverhangSeriesName <> "" Then
            ' The override name takes the place of "Select" in English or "Sélect" in French, only
            ' when the override is not empty.
            Transom_SeriesName = Transom_SeriesName.Replace("Select", SliderOverhangSeriesName).Replace("Sélect", SliderOverhangSeriesName)
        End If

        'MMSINC-15
        If ows.SeriesID = 2 Or ows.SeriesID = 23 Then
            'Prima doesn't use custom prefix, only select does. Only change series if there is a 'Custom' Magic word, otherwise use the old prefix logic.
            If SliderOverhangSeriesName <> "" Then
                ' For series 2 and 23, a NUANCE unit swaps the Select word and any other unit type
                ' swaps "Prima". The old name stays when there is no override.
                If Transom_UnitType.ToUpper = "NUANCE" Then
                    Transom_SeriesName = Transom_SeriesName.Replace("Select", SliderOverhangSeriesName).Replace("Sélect", SliderOverhangSeriesName)
                Else
                    Transom_SeriesName = Transom_SeriesName.Replace("Prima", SliderOverhangSeriesName)
                End If
            End If
        End If


        If SliderMode = True Then
            Transom_dimension1 = PreProcessedUnitName
        End If

        Dim product_DisplayDimension2 As String = ""

        ' Each size is rounded to the nearest 1/64 and followed by a double-quote character. For
        ' example, 35.51 is nearest to 2273/64, which is 35 and 33/64. When the width is missing,
        ' the line starts with "x ".
        If ows.Dimensions("Overall Frame Width") IsNot Nothing Then
            Dim curValue As Single = 0
            curValue = ows.Dimensions("Overall Frame Width").Value
            Product_Dimension1 = ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(curValue, 0.015625F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) & Chr(34)
        End If
        Product_Dimension1 &= "x "
        If ows.Dimensions("Overall Frame Height") IsNot Nothing Then
            Dim curValue As Single = 0
            curValue = ows.Dimensions("Overall Frame Height").Value
            Product_Dimension1 &= ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(curValue, 0.015625F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) & Chr(34)
        End If
        ' The labels use English only when TranslateTo is English, so any other language gets the
        ' French labels.
        If ows.Dimensions("Overall Frame Short Side") IsNot Nothing Then
            If TranslateTo = DescriptionLanguage.English Then
                Product_Dimension1 &= ", Short Side: "
            Else
                Product_Dimension1 &= ", Côté Court: "
            End If
            Dim curValue As Single = ows.Dimensions("Overall Frame Short Side").Value
            Product_Dimension1 &= ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(curValue, 0.015625F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) & Chr(34)
        End If
        If ows.Dimensions("Overall Frame Head Length") IsNot Nothing Then
            If TranslateTo = DescriptionLanguage.English Then
                Product_Dimension1 &= ", Head Length: "
            Else
                Product_Dimension1 &= ", Largeur Tête: "
            End If
            Dim curValue As Single = ows.Dimensions("Overall Frame Head Length").Value
            Product_Dimension1 &= ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(curValue, 0.015625F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) & Chr(34)
        End If

        If ows.Dimensions("Overall Frame Pitch Offset") IsNot Nothing Then
            If TranslateTo = DescriptionLanguage.English Then
                Product_Dimension1 &= ", Pitch Offset: "
            Else
                Product_Dimension1 &= ", Distance du Cadre: "
            End If
            Dim curValue As Single = ows.Dimensions("Overall Frame Pitch Offset").Value
            Product_Dimension1 &= ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(curValue, 0.015625F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) & Chr(34)
        End If

        ' A custom-size qualifier replaces the whole overall-size text with the slider call size
        ' plus the qualifier. In SliderMode without a qualifier, a non-empty call size still
        ' replaces it.
        If Transom_dimension2 <> "" Then
            Product_Dimension1 = SlidingDoorDimensionString
            Product_Dimension1 &= Transom_dimension2
        ElseIf SliderMode = True Then
            'CR#50961 for slider description: remove "sliding door"
            If SlidingDoorDimensionString <> "" Then
                Product_Dimension1 = SlidingDoorDimensionString
            End If
        End If

        'For slider
        If ows.BaseProductType = ProductTypes.Entranceway Then
            ' A multi-window entranceway gets one more line of per-window frame sizes. Removing
            ' the size of the last window, spaces and commas from the list leaves nothing only
            ' when every window has that same size. For example, three windows of 12" x 80" print
            ' as "3 x 12"x 80"", and different sizes are listed separated by commas.
            If ows.Windows.Count > 1 Then
                Dim maxwidth As String = ""
                Dim savedmaxwidth As String = ""
                Dim windowcount As Integer = 0
                Product_Dimension1 &= vbCrLf
                Dim temp As String = ""
                Dim firstpanelwidth As String = ""
                For Each curWindow As Window In ows.Windows
                    savedmaxwidth = ""
                    If curWindow.Dimensions("Frame Width") IsNot Nothing Then
                        Dim curValue As Single = 0
                        curValue = curWindow.Dimensions("Frame Width").Value
                        savedmaxwidth = ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(curValue, 0.015625F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) & Chr(34)
                    End If
                    savedmaxwidth &= "x "
                    If curWindow.Dimensions("Frame Height") IsNot Nothing Then
                        Dim curValue As Single = 0
                        curValue = curWindow.Dimensions("Frame Height").Value
                        savedmaxwidth &= ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(curValue, 0.015625F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) & Chr(34)
                    End If
                    windowcount += 1
                    If windowcount > 1 Then
                        temp &= ", "
                    End If
                    temp &= savedmaxwidth
                    firstpanelwidth = savedmaxwidth
                Next
                If temp.Replace(firstpanelwidth, "").Replace(" ", "").Replace(",", "") <> "" Then
                    Product_Dimension1 &= temp
                Else
                    Product_Dimension1 &= windowcount & " x " & firstpanelwidth
                End If
            End If
        End If

        ' A trailing space is added only to a non-empty swing, so an empty one adds no extra gap
        ' before the display name.
        DoorSwingOperation = getDoorSwingOperation(ocommon)
        If TranslateTo = DescriptionLanguage.French Then
            DoorSwingOperation = TranslateValuetoFrench_Answer(DoorSwingOperation)
        End If

        If DoorSwingOperation.Length > 0 Then
            DoorSwingOperation &= " "
        End If

        'Transom
        If ows.BaseProductType = ProductTypes.Entranceway Then
            ' Each window can rewrite "Transom" in the series name. Once a rewrite happens, the
            ' word is gone and later windows change nothing. An English toplite leaves the word
            ' alone, so a later window may still rewrite it.
            For Each transomwindow As Window In ows.Windows
                'MMSINC-1280
                'If the set is mulled as a sidelite, change windowset name Transom as Sidelite
                'Else check if the set is mulled as toplite, change windowset name Transom as Toplite
                If CSSharedFunctions.IsDirectSetMulledAsSidelite(transomwindow) Then
                    If Me.TranslateTo = DescriptionLanguage.French Then
                        Transom_SeriesName = Transom_SeriesName.Replace("Transom", "Latéral")
                    Else
                        Transom_SeriesName = Transom_SeriesName.Replace("Transom", "Sidelite")
                    End If
                ElseIf CSSharedFunctions.IsDirectSetMulledAsToplite(transomwindow) Then
                    If Me.TranslateTo = DescriptionLanguage.French Then
                        Transom_SeriesName = Transom_SeriesName.Replace("Transom", "Imposte")
                    End If
                Else
                    If Me.TranslateTo = DescriptionLanguage.French Then
                        Transom_SeriesName = Transom_SeriesName.Replace("Transom", "Verre Plein")
                    Else
                        Transom_SeriesName = Transom_SeriesName.Replace("Transom", "Direct-Set")
                    End If
                End If
            Next
            ' For entranceways, the display name is forced to "Transom" and the swing is cleared.
            ' A shape other than a rectangle takes its override display text and falls back to the
            ' shape's enum name when there is none.
            Transom_dimension1 = "Transom"
            DoorSwingOperation = ""
            If ows.Shape <> WindowTypes.Rectangle Then
                Transom_Shape = GenerateDescription_GetOverrideValue("Product", "ShapeDisplay", ows.Shape.ToString)
                If Transom_Shape = "" Then
                    Transom_Shape = ows.Shape.ToString
                End If
            End If
        End If

        'Adjust based on transom setting
        If Transom_SeriesName = Transom_dimension1 Then
            Transom_dimension1 = ""
        End If

        product_DisplayDimension2 = Transom_dimension1

        If Me.TranslateTo = DescriptionLanguage.French Then
            If Transom_Shape <> "" Then
                Transom_Shape = TranslateValuetoFrench_WindowSets(Transom_Shape, 2)
            End If
        End If

        If (Transom_Shape <> "") Then
            Transom_Shape = " " & Transom_Shape
        End If

        Result &= Transom_Shape

        If SliderMode = False Then
            Result = Transom_SeriesName & " " & Result
        End If

        If SliderMode = False Then
            If (DescriptionMode = HingeDescriptionType.CompleteUnit Or DescriptionMode = HingeDescriptionType.FrameOnly) Then
                ' For example, series "S", swing "Left " and display "D" give "S Left D ", then a
                ' new line, then the dimension text. With no shape, "S " comes from joining the
                ' series to an empty Result.
                Result = Result & "" & DoorSwingOperation & product_DisplayDimension2 & " " & vbNewLine & Product_Dimension1
            Else
                Result &= "" & DoorSwingOperation & product_DisplayDimension2 & " "
            End If
        Else
            Result = Transom_SeriesName & vbNewLine & Product_Dimension1
        End If

        ' An empty series name leaves one leading space, and only that one space is removed.
        If Result.StartsWith(" ") Then
            Result = Result.Substring(1)
        End If
        'Replacement
        If bypassRoma = False Then
            ' The second pass reloads the rows and applies only the forward attr1-to-attrvalue
            ' direction, now across the whole text, so shape, swing and dimension text can change
            ' too.
            FillAttributeDataset(strSQL, dtResults)
            For Each eachrow As DataRow In dtResults.Rows
                If eachrow IsNot Nothing Then
                    Dim SkipFilter As Boolean = False
                    If BypassDic.ContainsKey(eachrow(0).ToString) AndAlso BypassDic.Item(eachrow(0).ToString) = eachrow(1).ToString Then
                        SkipFilter = True
                    End If
                    If SkipFilter = False Then
                        Result = Result.Replace(eachrow(0), eachrow(1))

                    End If
                End If
            Next
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Scans every window of every set and keeps the last visible UnitTag value that differs from
    ''' the one held. For example, "-", " - ", "--" or an empty tag all return an empty string, and
    ''' any other tag gets a French or English label in front.
    ''' </summary>
    Public Function GenerateDescription_Tag(ByVal oCommon As VSACommon) As String
        'Similar to opening tag.
        Dim UnitTag As String = ""
        For Each oWindowSet As Windowset In oCommon.WindowSets
            For Each curWindow As Window In oWindowSet.Windows
                If curWindow.QuestionGroups(qgUNITTYPE) IsNot Nothing AndAlso
                   curWindow.QuestionGroups(qgUNITTYPE).Questions("UnitTag") IsNot Nothing AndAlso
                   curWindow.QuestionGroups(qgUNITTYPE).Questions("UnitTag").Visible = True AndAlso
                   UnitTag <> curWindow.QuestionGroups(qgUNITTYPE).Questions("UnitTag").CurrentStringValue Then

                    UnitTag = curWindow.QuestionGroups(qgUNITTYPE).Questions("UnitTag").CurrentStringValue
                End If
            Next
        Next

        If UnitTag.Replace(" ", "") = "-" Or UnitTag.Replace("-", "") = "" Then
            Return ""
        Else
            'STLSOFT-612 - Translate French
            If Me.TranslateTo = DescriptionLanguage.French Then
                Return "Indentification : " & UnitTag
            End If
            Return "Tag : " & UnitTag
        End If

    End Function
    ''' <summary>
    ''' Fills the dictionary with attr3-to-attrvalue pairs from the 'Bypass' rows for this client.
    ''' Dictionary.Add throws if two rows share the same attr3. A null table leaves the dictionary
    ''' unchanged.
    ''' </summary>
    Private Sub ProductTreeFilter_LoadBypassDictionnary(ClientID As String, ByRef aDic As Dictionary(Of String, String))

        Dim strSQL As String = "select attr3, attrvalue from attributes where groupid = 143 and attr1 = 'Bypass' and attr2 = '" & Replace(ClientID, "'", "''") & "'"
        Dim dtResults As DataTable = Nothing
        FillAttributeDataset(strSQL, dtResults)
        If Not dtResults Is Nothing Then
            For Each eachrow As DataRow In dtResults.Rows
                aDic.Add(eachrow(0).ToString, eachrow(1).ToString)
            Next
        End If

    End Sub
    ''' <summary>
    ''' For each window that has both questions, the two visibility flags choose the value. Both
    ''' visible takes the configuration answer, and only the plain question visible takes its
    ''' answer. The other two cases clear the value. The last window to set or clear it wins.
    ''' </summary>
    Private Function GenerateDescription_OperationVenting2(ByVal oWS As Windowset) As String
        Dim Search As String
        Dim OpeVent As String = ""
        Dim replacestring As String

        Search = "Operation / Venting"

        For Each oWindow As Window In oWS.Windows
            If oWindow.QuestionGroups(qgUNITTYPE).Questions(Search) IsNot Nothing AndAlso oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting") IsNot Nothing Then
                If Not oWindow.QuestionGroups(qgUNITTYPE).Questions(Search).Visible And Not oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting").Visible Then
                    OpeVent = ""
                ElseIf oWindow.QuestionGroups(qgUNITTYPE).Questions(Search).Visible And oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting").Visible Then
                    If oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting").CurrentAnswer IsNot Nothing Then
                        OpeVent = oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting").CurrentAnswer.DisplayName
                    End If
                ElseIf oWindow.QuestionGroups(qgUNITTYPE).Questions(Search).Visible And Not oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting").Visible Then
                    If oWindow.QuestionGroups(qgUNITTYPE).Questions(Search).CurrentAnswer IsNot Nothing Then
                        OpeVent = oWindow.QuestionGroups(qgUNITTYPE).Questions(Search).CurrentAnswer.DisplayName
                    End If
                ElseIf Not oWindow.QuestionGroups(qgUNITTYPE).Questions(Search).Visible And oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting").Visible Then
                    OpeVent = ""
                End If
            End If
        Next

        If OpeVent <> "" Then
            replacestring = TranslateOperationVenting(OpeVent)
            ' An unchanged result means no code term was matched, so the whole value goes through
            ' the French answer table instead. A non-empty result gets a leading ", " so it can be
            ' appended.
            If replacestring = OpeVent Then
                If Me.TranslateTo = DescriptionLanguage.French Then
                    OpeVent = TranslateValuetoFrench_Answer(OpeVent)
                End If
            Else
                OpeVent = replacestring
            End If
            OpeVent = ", " & OpeVent
        End If

        Return OpeVent

    End Function
    ''' <summary>
    ''' Splits on "/" and sends each part through the term replacer, then joins the parts with " /
    ''' ". For example, "SL/FIXED" becomes "Panel Sidelite / Fixed" in English. Input without a
    ''' slash goes through the replacer whole.
    ''' </summary>
    Private Function TranslateOperationVenting(ByVal Input As String) As String
        Dim outputstring() As String
        Dim result As String = ""
        result = Input
        If Input.Contains("/") Then
            outputstring = Input.Split("/"c)
            result = ""
            For index As Integer = 0 To outputstring.Length - 1
                outputstring(index) = OperationVentingTermReplacer(outputstring(index))
                If result.Length > 0 Then
                    result &= " / "
                End If
                result &= outputstring(index)
            Next
        Else
            result = OperationVentingTermReplacer(Input)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Drops at most one leading and one trailing space, then matches the code without regard to
    ''' case. Unknown text comes back trimmed, and input of zero or one character comes back as an
    ''' empty string.
    ''' </summary>
    Private Function OperationVentingTermReplacer(ByVal Input As String) As String
        Dim result As String = ""
        If Input.Length > 1 Then
            If Input.StartsWith(" ") Then
                Input = Right(Input, Input.Length - 1)
            End If
            If Input.EndsWith(" ") Then
                Input = Left(Input, Input.Length - 1)
            End If

            If Me.TranslateTo = DescriptionLanguage.French Then
                Select Case Input.ToUpper
                    Case "SLD"
                        result = "Volet Latéral Plein"
                    Case "LEFT"
                        result = "Penturé à gauche"
                    Case "RIGHT"
                        result = "Penturé à droite"
                    Case "FIXED"
                        result = "Fixe"
                    Case "SL"
                        result = "Volet Latéral"
                    Case Else
                        result = Input
                End Select
            Else

                Select Case Input.ToUpper
                    Case "SLD"
                        result = "Direct Sidelite"
                    Case "LEFT"
                        result = "Left Hinged"
                    Case "RIGHT"
                        result = "Right Hinged"
                    Case "FIXED"
                        result = "Fixed"
                    Case "SL"
                        result = "Panel Sidelite"
                    Case Else
                        result = Input
                End Select

            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Takes the StringValue answer of the last window that has one and translates it for French.
    ''' The text is then cut at the last comma, so "A, B, C" becomes "A, B". A comma at index 0 is
    ''' kept, and a non-empty result gets a leading ", ".
    ''' </summary>
    Private Function GenerateDescription_OperationVenting(ByVal oWS As Windowset) As String
        Dim OpeVent As String = ""

        For Each oWindow As Window In oWS.Windows

            If oWindow.QuestionGroups(qgUNITTYPE) IsNot Nothing AndAlso oWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") IsNot Nothing AndAlso oWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting").CurrentAnswer IsNot Nothing Then
                OpeVent = oWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting").CurrentAnswer.StringValue
            End If
        Next

        If Me.TranslateTo = DescriptionLanguage.French Then
            OpeVent = TranslateValuetoFrench_Answer(OpeVent)
        End If
        If OpeVent.Contains(",") Then
            Dim indexOf As Integer = OpeVent.LastIndexOf(",")
            If indexOf > 0 Then
                OpeVent = OpeVent.Substring(0, indexOf)
            End If

        End If
        If OpeVent.Length > 0 Then
            OpeVent = ", " & OpeVent
        End If
        Return OpeVent
    End Function
End Class
