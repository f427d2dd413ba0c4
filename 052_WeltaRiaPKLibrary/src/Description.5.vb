' Customizes the generated description script for door configurations. It builds the line-item
' description by product kind, then adjusts single values, answers and grille text as the base
' description engine calls each override. Most overrides call the base method first and then
' rewrite its result, depending on the shared TranslateTo language and on the VSACommon
' configuration. The private routines write lead times, category fields and the product code onto
' the VSACommon they receive, so their results depend on the windows and answers already set on
' it.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Labeler
Imports ZALDETIA.DataLayer
Imports WeltaRia.VSAData
Imports WeltaRia.Connector
Imports WeltaRia.SharedInterface
Imports WeltaRia.VSAFactory
Imports WeltaRia.NonCS_Description
Imports System.Math

Partial Public Class Description
    Inherits GeneratedScript_Description


#Region "Custom Description"

    ''' <summary>
    ''' Removes "name = answer" fragments from a description string for every question in the named
    ''' group whose backend name starts with "$", across all windows. Groups missing from a window
    ''' are skipped, and a fragment that is not in the string is left alone.
    ''' </summary>
    Private Function Filter_out_EnergystarStuff_OldDescription(Input As String, sourceCommon As VSACommon, questiongroupname As String) As String
        Dim results As String = Input
        For Each oW As Window In sourceCommon.Windows
            If oW.QuestionGroups(questiongroupname) IsNot Nothing Then
                For Each oQ As Question In oW.QuestionGroups(questiongroupname).Questions
                    ' Only questions whose backend name has a leading "$" are removed; all other
                    ' questions in the group stay in the text.
                    If oQ.BackendName.StartsWith("$") Then
                        If oQ.CurrentAnswer IsNot Nothing Then
                            ' Example: with display name "Rating" and answer "Yes", the input
                            ' "Door, Rating = Yes, Size" becomes "Door, Size". The match includes
                            ' the leading comma and space, so the first item in a list has no
                            ' comma before it and is not removed.
                            results = results.Replace(", " & oQ.DisplayName & " = " & oQ.CurrentAnswer.DisplayName, "")
                        Else
                            ' With no current answer, only ", Rating = " is removed, so any text
                            ' that followed the equals sign stays in place.
                            results = results.Replace(", " & oQ.DisplayName & " = ", "")
                        End If
                    End If
                Next
            End If
        Next
        ' A single Replace pass turns each pair of spaces into one, so three spaces in a row end
        ' up as two, not one.
        Return results.Replace("  ", " ")
    End Function

    ''' <summary>
    ''' Builds a new description rather than changing DescriptionClass, which is not read here. The
    ''' product checks are separate Ifs, so if more than one matches, the last generator that runs
    ''' sets the text. If none matches, FullLineItemDescription keeps the default value of a new
    ''' clsDescription.
    ''' </summary>
    Public Overrides Function Desc_BuildLineItemDescription(SourceCommon As VSACommon, DescriptionClass As clsDescription) As clsDescription
        Dim newDescription As New clsDescription
        If IsThisAHingeDoor(SourceCommon) Then
            newDescription.FullLineItemDescription = GenerateDescriptionHinge(SourceCommon)
        End If
        If IsThisASliderDoor(SourceCommon) Then
            newDescription.FullLineItemDescription = GenerateDescriptionSlider(SourceCommon)
        End If
        If IsThisAThermo(SourceCommon) Then
            newDescription.FullLineItemDescription = GenerateDescriptionThermo(SourceCommon)
        End If
        If IsThisASlabOnly(SourceCommon) Then
            newDescription.FullLineItemDescription = GenerateDescriptionSlabOnly(SourceCommon)
        End If
        If IsThisAPart(SourceCommon) Then
            newDescription.FullLineItemDescription = GenerateDescriptionParts(SourceCommon)
        End If
        ' After the text is built, some clients get a fixed word and its trailing space removed
        ' from the whole description.
        Try
            If SourceCommon.clientInfo IsNot Nothing Then
                Dim RemoveTorbeto As Boolean = False
                ' The client name is uppercased before the match, and the pattern includes a
                ' trailing space, so the name must have more text after that word.
                If SourceCommon.clientInfo.ClientName.ToUpper.Contains("HARBORVIEW ") Then
                    RemoveTorbeto = True
                ElseIf SourceCommon.clientInfo.IntegrationID = "M3592" Or
                   SourceCommon.clientInfo.IntegrationID = "M5421" Then
                    ' The two integration IDs are compared exactly, case included. The Or here
                    ' evaluates both comparisons.
                    RemoveTorbeto = True
                End If
                If RemoveTorbeto Then
                    Dim sLineItemDescription As String
                    sLineItemDescription = newDescription.FullLineItemDescription
                    sLineItemDescription = sLineItemDescription.Replace("Torbeto ", "")
                    newDescription.FullLineItemDescription = sLineItemDescription
                End If
            End If
        Catch ex As Exception

        End Try

        Return newDescription
    End Function

    ''' <summary>
    ''' Returns the base groups unchanged. Any custom description groups would have to be added to
    ''' the list here.
    ''' </summary>
    Public Overrides Function Desc_AddCustomDescriptionGroups(SourceCommon As WeltaRia.VSACommon, DescriptionClass As NonCS_Description.clsDescription, DescGroupList As System.Collections.Generic.List(Of NonCS_Description.clsDescriptionGroup)) As System.Collections.Generic.List(Of NonCS_Description.clsDescriptionGroup)
        Return MyBase.Desc_AddCustomDescriptionGroups(SourceCommon, DescriptionClass, DescGroupList)
    End Function

    ''' <summary>
    ''' Dimension answers are displayed exactly as the base produces them.
    ''' </summary>
    Public Overrides Function Desc_Dimension_AnswerDisplay(oD As WeltaRia.Dimension, SourceCommon As WeltaRia.VSACommon, DescGroup As NonCS_Description.clsDescriptionGroup) As String
        Return MyBase.Desc_Dimension_AnswerDisplay(oD, SourceCommon, DescGroup)
    End Function

    ''' <summary>
    ''' Starts from the base bar-layout text and only rewrites it for French output.
    ''' </summary>
    Public Overrides Function Desc_GrilleBarLayout(StandardBarLayout As String, oGlass As WeltaRia.Glass, ow As WeltaRia.Window, sourcecommon As WeltaRia.VSACommon) As String
        Dim NewOut As String
        NewOut = MyBase.Desc_GrilleBarLayout(StandardBarLayout, oGlass, ow, sourcecommon)
        ' The swap runs only when all of these hold: the output is French, the window's grille
        ' pattern has GPI 1, and the layout text contains both "W" and "H". The AndAlso chain
        ' checks for Nothing before Contains is called.
        If TranslateTo = DescriptionLanguage.French AndAlso ow.Grillepattern IsNot Nothing AndAlso ow.Grillepattern.GPI = 1 AndAlso
                  NewOut IsNot Nothing AndAlso (NewOut.Contains("W") And NewOut.Contains("H")) Then
            ' Every capital "W" is replaced, not just the first one. For example, "3W 2H" becomes
            ' "3L 2H". Lowercase letters are not affected.
            NewOut = Replace(NewOut, "W", "L")
        End If
        Return NewOut
    End Function

    ''' <summary>
    ''' Returns the base "no grilles" wording unchanged.
    ''' </summary>
    Public Overrides Function Desc_NoGrillesDescription(NoGrillesDesc As String, oGlass As WeltaRia.Glass, ow As WeltaRia.Window, sourcecommon As WeltaRia.VSACommon) As String
        Return MyBase.Desc_NoGrillesDescription(NoGrillesDesc, oGlass, ow, sourcecommon)
    End Function

    ''' <summary>
    ''' Individual description lines pass through unchanged from the base.
    ''' </summary>
    Public Overrides Function Desc_OverrideDescriptionIndividualLine(strDescriptionGroupName As String, strLine As String, DescGroup As NonCS_Description.clsDescriptionGroup, SourceCommon As WeltaRia.VSACommon) As String
        Dim newout As String
        newout = MyBase.Desc_OverrideDescriptionIndividualLine(strDescriptionGroupName, strLine, DescGroup, SourceCommon)
        Return newout
    End Function


    ''' <summary>
    ''' Sub-description identifiers are taken from the base unchanged.
    ''' </summary>
    Public Overrides Function Desc_OverrideQuestionGroupSubDescriptionIdentifier(SubDescID As String, oG As WeltaRia.QuestionGroup, ParentObject As NonCS_Description.ParentObjectType, WindowCounter As Integer, SourceCommon As WeltaRia.VSACommon, oW As WeltaRia.Window, DictionaryList As System.Collections.Generic.Dictionary(Of String, NonCS_Description.clsDescriptionGroup)) As String
        Dim newout As String
        newout = MyBase.Desc_OverrideQuestionGroupSubDescriptionIdentifier(SubDescID, oG, ParentObject, WindowCounter, SourceCommon, oW, DictionaryList)
        Return newout
    End Function

    ''' <summary>
    ''' Gets the base answer text, translates it for grille groups, and can blank the color answer
    ''' in the color-and-finish group when the paint answers make it redundant. DescGroup must not
    ''' be Nothing, because its HeaderBackEndName is read on every call.
    ''' </summary>
    Public Overrides Function Desc_Question_AnswerDisplay(ByVal oQ As WeltaRia.Question, ByVal SourceCommon As WeltaRia.VSACommon,
                                                          DescGroup As NonCS_Description.clsDescriptionGroup,
                                                          Optional ByVal oG As WeltaRia.QuestionGroup = Nothing) As String
        Dim newout As String
        newout = MyBase.Desc_Question_AnswerDisplay(oQ, SourceCommon, DescGroup, oG)

        Dim bGColorFinishColorFound As Boolean
        Dim bGColorFinishPaintFound As Boolean

        ' Translation only applies to the grilles header group. Both language branches send the
        ' answer through the matching translator with the Answer area.
        If TranslateTo = DescriptionLanguage.French And DescGroup.HeaderBackEndName = qgGRILLES Then
            newout = TranslateValuetoFrench(newout, TranslationAreas.Answer)
        ElseIf TranslateTo = DescriptionLanguage.English And DescGroup.HeaderBackEndName = qgGRILLES Then
            newout = TranslateValuetoEnglish(newout, TranslationAreas.Answer)
        End If

        'Do not display color answer in a QG header and question when "Not Painted" or "Yes (Exterior/Interior same)" has been selected for Paint

        bGColorFinishColorFound = False
        bGColorFinishPaintFound = False

        ' The color-hiding logic needs the question group. When oG is omitted, both flags stay
        ' False and the answer is returned as translated.
        If oG IsNot Nothing Then
            If oG.BackendName = qgCOLORANDFINISH Then
                If oG.Questions(qCOLORFINISHPaint) IsNot Nothing Then
                    ' Case 1: paint is set to the same color inside and outside.
                    If oG.Questions(qCOLORFINISHPaint).CurrentAnswerBackendName = "Yes (Exterior and Interior Same)" Then
                        bGColorFinishPaintFound = True
                    End If
                End If

                If oG.Questions(qCOLORFINISHPaint) IsNot Nothing Then
                    If oG.Questions(qCOLORFINISHPaint).CurrentAnswerBackendName = "Yes (Exterior and Interior Different)" Then
                        ' Every "Different" case needs both the exterior and interior paint-color
                        ' questions, or none of the checks below can run.
                        If ((oG.Questions("Exterior Paint Color") IsNot Nothing) AndAlso oG.Questions("Interior Paint Color") IsNot Nothing) Then


                            ' Both sides are painted all one color, so the color answer is hidden
                            ' here as well.
                            If oG.Questions("Exterior Paint Color").CurrentAnswerBackendName = "Exterior painted all same color" AndAlso
                             oG.Questions("Interior Paint Color").CurrentAnswerBackendName = "Interior painted all same color" Then
                                bGColorFinishPaintFound = True
                            End If

                            ' Cases 2 to 4 also compare slab colors, so they run only when both
                            ' slab-color questions exist.
                            If ((oG.Questions("Interior Slab Color") IsNot Nothing) AndAlso oG.Questions("Exterior Slab Standard Color") IsNot Nothing) Then
                                'Case 2
                                If (oG.Questions("Exterior Paint Color").CurrentAnswerBackendName = "Exterior painted all same color" AndAlso
                             oG.Questions("Interior Paint Color").CurrentAnswerBackendName = "Interior painted different colors" AndAlso
                             oG.Questions("Interior Slab Color").CurrentAnswerBackendName <> "White #141") Then
                                    bGColorFinishPaintFound = True
                                End If

                                'case3
                                If (oG.Questions("Interior Paint Color").CurrentAnswerBackendName = "Interior painted all same color" AndAlso
                           oG.Questions("Exterior Paint Color").CurrentAnswerBackendName = "Exterior painted different colors" AndAlso
                           oG.Questions("Exterior Slab Standard Color").CurrentAnswerBackendName <> "White #141") Then
                                    bGColorFinishPaintFound = True
                                End If

                                'Case 4 
                                If (oG.Questions("Interior Paint Color").CurrentAnswerBackendName = "Interior painted different colors" AndAlso
                          oG.Questions("Interior Slab Color").CurrentAnswerBackendName <> "White #141" AndAlso
                          oG.Questions("Exterior Paint Color").CurrentAnswerBackendName = "Exterior painted different colors" AndAlso
                          oG.Questions("Exterior Slab Standard Color").CurrentAnswerBackendName <> "White #141") Then
                                    ' Case 4 needs both sides to use different colors, and neither
                                    ' slab can be "White #141".
                                    bGColorFinishPaintFound = True
                                End If
                            End If
                        End If
                    End If
                End If

                ' Only the color question itself is a candidate for blanking. Every other question
                ' in the group keeps its answer.
                Select Case oQ.BackendName
                    Case qCOLORFINISHColor
                        bGColorFinishColorFound = True
                    Case Else
                End Select
            End If
        End If

        ' The answer is blanked only when the question is the color question and a paint case
        ' matched. It becomes an empty string, not Nothing, so the caller still gets a string.
        If bGColorFinishColorFound And bGColorFinishPaintFound Then
            If newout IsNot Nothing Then
                newout = ""
            End If

        End If

        Return newout
    End Function
    ''' <summary>
    ''' Starts with NewOut set to Nothing, which here means that nothing has overridden the value
    ''' yet. Any value still Nothing at the end goes to the base.
    ''' </summary>
    Public Overrides Function Desc_OverrideValues(Field As String, OrigValue As String, DescGroup As NonCS_Description.clsDescriptionGroup, SourceCommon As VSACommon, Optional Source As Object = Nothing) As String
        Dim NewOut As String = Nothing

        '* -Change for the French text string issues on the description '*
        If DescGroup.HeaderBackEndName = qgGRILLES Then
            If TranslateTo = DescriptionLanguage.French Then
                Select Case Field
                    Case "GrilleAppName"
                        OrigValue = TranslateValuetoFrench(OrigValue, TranslationAreas.GrilleApp)
                    Case "GrillePatternName"
                        OrigValue = TranslateValuetoFrench(OrigValue, TranslationAreas.GrillePattern)
                End Select
            ElseIf TranslateTo = DescriptionLanguage.English Then
                Select Case Field
                    Case "GrilleAppName"
                        OrigValue = TranslateValuetoEnglish(OrigValue, TranslationAreas.GrilleApp)
                    Case "GrillePatternName"
                        OrigValue = TranslateValuetoEnglish(OrigValue, TranslationAreas.GrillePattern)
                    Case Else
                End Select
            End If
        End If

        ' For French clients, names and answers are looked up as attributes using the field name
        ' plus " - FR" as the key. Fields not in the list skip this lookup.
        If CommonConstants.IsFrenchClient(SourceCommon, Nothing) Then
            Select Case Field
                Case "DimensionName",
                     "DimensionAnswerName",
                     "DimensionAnswerDisplay",
                     "QuestionName",
                     "QuestionAnswerName",
                     "QuestionAnswerDisplay"
                    Dim lookupCategory As String = "14"
                    Dim headerBackendName As String = DescGroup.HeaderBackEndName
                    Dim field1 As String = Field & " - FR"
                    Dim value As String = OrigValue
                    ' The lookup uses category "14", the group's header backend name, the suffixed
                    ' field name, and the current value.
                    NewOut = SourceCommon.LookupAttribute(lookupCategory, headerBackendName, field1, value)
                    ' An empty lookup result counts as not found, so the value falls back to the
                    ' base. NewOut.Length assumes LookupAttribute returns a string, not Nothing.
                    If NewOut.Length = 0 Then
                        NewOut = Nothing
                    End If
            End Select
        End If
        If NewOut Is Nothing Then

            ' Reached when the client is not French, the field is not a lookup field, or the
            ' lookup returned nothing. The base then gets the possibly translated OrigValue.
            NewOut = MyBase.Desc_OverrideValues(Field, OrigValue, DescGroup, SourceCommon, Source)

        End If

        Return NewOut
    End Function
#End Region

#Region "Universal DEBUG"
    ''' <summary>
    ''' Works out the longest production lead time and the distinct lead-time codes across all
    ''' windows. It stores them as custom fields and in Category1 and Category2.
    ''' </summary>
    Private Sub SetLineItemCustomFields(ByRef oCommon As VSACommon)
        Dim LeadDayCodesAsString As String
        ' The dictionary is used only as a set of codes to remove duplicates; its integer values
        ' are always 0.
        Dim LeadDayCodes As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        Dim LeadDays As Integer = 0

        For Each oW As Window In oCommon.Windows
            If oW.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
                If oW.QuestionGroups(qgUNITTYPE).Questions("Production Lead Time") IsNot Nothing Then
                    Dim tmpLeadDays As Integer = 0
                    ' Val reads the leading number, so "12 days" gives 12 and non-numeric text
                    ' gives 0. Only positive values can raise the maximum.
                    tmpLeadDays = Val(oW.QuestionGroups(qgUNITTYPE).Questions("Production Lead Time").CurrentStringValue)
                    If tmpLeadDays > 0 Then
                        If tmpLeadDays > LeadDays Then
                            LeadDays = tmpLeadDays
                        End If
                    End If
                End If
                If oW.QuestionGroups(qgUNITTYPE).Questions("Lead Time Codes") IsNot Nothing Then
                    Dim leadtimecodesasstring As String = oW.QuestionGroups(qgUNITTYPE).Questions("Lead Time Codes").CurrentStringValue

                    ' Codes may be separated by "|". Example: windows with "A|B" and "B|C" give
                    ' the set A, B, C. A value without "|" is added as one code, even an empty
                    ' string.
                    If leadtimecodesasstring.Contains("|") Then
                        Dim leadtimecodes() As String = leadtimecodesasstring.Split("|")

                        For I As Integer = 0 To leadtimecodes.Length - 1
                            If LeadDayCodes.ContainsKey(leadtimecodes(I).Replace("|", "")) = False Then
                                LeadDayCodes.Add(leadtimecodes(I).Replace("|", ""), 0)
                            End If
                        Next
                    Else
                        If LeadDayCodes.ContainsKey(leadtimecodesasstring) = False Then
                            LeadDayCodes.Add(leadtimecodesasstring, 0)
                        End If
                    End If
                End If
            End If
        Next

        LeadDayCodesAsString = ""
        ' Rebuilds a "|"-joined string in the order the dictionary lists its keys. This places a
        ' separator only between codes, never at the start.
        For Each iLeadTimeCode As KeyValuePair(Of String, Integer) In LeadDayCodes
            If LeadDayCodesAsString.Length > 0 Then
                LeadDayCodesAsString = LeadDayCodesAsString & "|"
            End If
            LeadDayCodesAsString = LeadDayCodesAsString & iLeadTimeCode.Key

        Next

        ' The custom field gets the full code string, before it is cut to 75 characters. A missing
        ' collection skips only this step.
        If oCommon.CustomFieldCollection IsNot Nothing Then
            Dim Lnv As New CommonLibrary.NameValue.clsNameValueList
            Lnv.Add(New CommonLibrary.NameValue.clsNameValue("LeadTimeDays", LeadDays.ToString))
            Lnv.Add(New CommonLibrary.NameValue.clsNameValue("LeadTimeCodes", LeadDayCodesAsString))
            oCommon.CustomFieldCollection.Add(Lnv)
        End If
        ' Category2 is limited to 75 characters, so a long list can be cut off in the middle of a
        ' code.
        If LeadDayCodesAsString.Length > 75 Then
            LeadDayCodesAsString = Left(LeadDayCodesAsString, 75)
        End If
        ' When no window has a positive lead time, Category1 is "0".
        oCommon.Category1 = LeadDays.ToString
        oCommon.Category2 = LeadDayCodesAsString
    End Sub

    ''' <summary>
    ''' Chooses the product code in one of three ways: a separate routine for sliders, part codes
    ''' for parts, and a hinge routine with a built-up fallback for everything else.
    ''' </summary>
    Private Sub SetConfigurationProductCode(oCommon As VSACommon)
        '22077
        If IsThisASliderDoor(oCommon) Then
            oCommon.ProductCode = SetConfigurationProductCodeSlider(oCommon)
            Exit Sub
        End If

        ' Parts start from the series name. A single-window order then re-checks the series of
        ' that window, and the later checks below can replace the code again.
        If IsThisAPart(oCommon) Then
            If oCommon.Series.ToUpper.Contains("ENTRANCE") Then
                oCommon.ProductCode = "05-3061"
            Else

                oCommon.ProductCode = "01-3061"
            End If
            ' Any exception from the single-window check, such as a null series name, is ignored.
            ' The code chosen from oCommon.Series is kept.
            Try
                If oCommon.Windows.Count = 1 Then
                    If oCommon.Windows(0).SeriesName.ToUpper.Contains("ENTRANCE") Then
                        oCommon.ProductCode = "05-3061"
                    Else
                        oCommon.ProductCode = "01-3061"
                    End If
                End If
            Catch ex As Exception

            End Try

            If oCommon IsNot Nothing Then
                For Each ow As Window In oCommon.Windows
                    ' Only windows of the parts product type can replace the code. When several
                    ' windows match, each one can overwrite the result of the one before.
                    If ow.ProductType = ProductTypes.EtrancewaysParts Then
                        Dim ModelString As String
                        Try
                            If ow.QuestionGroups(qgPARTS) IsNot Nothing Then
                                If ow.QuestionGroups(qgPARTS).Questions("Part Number") IsNot Nothing Then

                                    ModelString = ow.QuestionGroups(qgPARTS).Questions("Part Number").CurrentStringValue
                                    Select Case ModelString.ToUpper()
                                        ' Both sides are uppercased, so part numbers match
                                        ' regardless of case. Unlisted part numbers keep the code
                                        ' set above.
                                        Case "P567-6GLT2-".ToUpper, "P667-6GLT2-".ToUpper
                                            oCommon.ProductCode = "10-3001"
                                        Case "Freight_Charges".ToUpper
                                            oCommon.ProductCode = "01-5088"
                                        Case Else

                                    End Select

                                End If
                            End If
                        Catch ex As Exception

                        End Try

                        ' The service check runs only when the Part_PTODesc question exists and is
                        ' visible.
                        If ow.QuestionGroups(qgPARTS) IsNot Nothing AndAlso ow.QuestionGroups(qgPARTS).Questions.Item("Part_PTODesc") IsNot Nothing AndAlso ow.QuestionGroups(qgPARTS).Questions.Item("Part_PTODesc").Visible Then
                            Dim PartNumber As String = ""
                            Dim PartCategory As String = ""
                            Try
                                PartNumber = ow.QuestionGroups(qgPARTS).Questions.Item("Part Number").CurrentStringValue
                                PartCategory = ow.QuestionGroups(qgPARTS).Questions("Part Category").CurrentStringValue
                                ' A part number or part category containing "SERVICE", in any
                                ' case, moves the two base part codes to service codes. Any other
                                ' code, such as one set from the part number, stays the same.
                                If PartNumber.ToUpper.Contains("SERVICE") Or PartCategory.ToUpper.Contains("SERVICE") Then
                                    Select Case oCommon.ProductCode
                                        Case "05-3061"
                                            oCommon.ProductCode = "01-5089"
                                        Case "01-3061"
                                            oCommon.ProductCode = "01-5088"
                                        Case Else

                                    End Select
                                End If
                            Catch ex As Exception
                            End Try

                        End If

                    End If
                Next
            End If
        Else

            ' For all other products, the hinge routine is tried first. The code is only built by
            ' hand when that routine returns an empty string.
            Dim ProdCode As String, ProdType As ProductTypes, ProdTypeConfig As ProductTypes, ProdCodeAddOn As String
            Dim w1 As Window, bConfig As Boolean, bYieldProdCode As Boolean, sseries As String
            ProdCode = SetConfigurationProductCodeHinge(oCommon)
            If ProdCode = "" Then
                ProdType = ProductTypes.Blank
                ProdTypeConfig = ProductTypes.Blank
                ProdCodeAddOn = ""
                w1 = Nothing
                bConfig = False
                bYieldProdCode = True
                If oCommon.Windows.Count > 0 Then
                    w1 = oCommon.Windows(0)
                End If
                ' The starting number depends on two checks. It is 90 when the selection is
                ' preferred, 80 for commodity items that are not preferred, and 50 otherwise.
                Dim def_number_start As Integer = 50
                If IsCommodity(oCommon) Then

                    If IsPreferedSelection(oCommon) Then
                        def_number_start = 90
                    Else
                        def_number_start = 80
                    End If

                Else
                    If IsPreferedSelection(oCommon) Then
                        def_number_start = 90
                    End If

                End If
                ' With no windows, ProductCode is not assigned.
                If w1 IsNot Nothing Then
                    ' The series is read from the first window only, even though the loop below
                    ' looks at every window.
                    sseries = oCommon.Windows(0).SeriesName.ToString
                    For Each ow As Window In oCommon.Windows
                        ' The product type is classified by the text of its enum name. A name
                        ' containing "Side" is treated as the sidelite configuration and checked
                        ' before "Door", so a name containing both counts as a sidelite.
                        If ow.ProductType.ToString.Contains("Side") Then
                            ProdTypeConfig = ow.ProductType
                        ElseIf ow.ProductType.ToString.Contains("Door") Then
                            ProdType = ow.ProductType
                        End If
                        ' Within the unit-type group, the unit-type question is found under the
                        ' same key as the group. Any answer other than "Complete Unit" marks the
                        ' unit as a configuration.
                        Dim QG As QuestionGroup = ow.QuestionGroups(qgUNITTYPE)
                        Dim Q As Question = Nothing
                        If QG IsNot Nothing Then
                            Q = QG.Questions(qgUNITTYPE)
                        End If
                        If Q IsNot Nothing Then
                            If Q.CurrentAnswerBackendName <> "Complete Unit" Then bConfig = True
                        End If
                        If QG IsNot Nothing Then
                            Q = QG.Questions("Product Branding")
                        End If
                        ' A branding answer sets the code prefix and resets the starting number,
                        ' replacing the series-based prefix. Because this runs for each window,
                        ' the last window with a matching branding wins.
                        If Q IsNot Nothing Then
                            If Q.CurrentAnswerBackendName = "Nuance" Then
                                ProdCodeAddOn = "08-"
                                def_number_start = 50
                                bYieldProdCode = False
                            End If
                            If Q.CurrentAnswerBackendName = "Omega" Then
                                ProdCodeAddOn = "09-"
                                def_number_start = 50
                                bYieldProdCode = False
                            End If
                            ' This branding is compared without regard to case. It also clears
                            ' bConfig, but a later window whose unit type is not complete can set
                            ' it again.
                            If Q.CurrentAnswerBackendName.ToUpper = "Classic".ToUpper Then
                                ProdCodeAddOn = "06-"
                                def_number_start = 70
                                bYieldProdCode = False
                                bConfig = False
                            End If


                        End If
                    Next
                    ' The series-based prefix applies only when no branding answer matched. An
                    ' unlisted series leaves the prefix empty.
                    If bYieldProdCode Then
                        Select Case sseries
                            Case "Bronze Entranceways"
                                ProdCodeAddOn = "07-"
                            Case "Gold Entranceways"
                                ProdCodeAddOn = "06-"
                            Case "Platinum Entranceways"
                                ProdCodeAddOn = "05-"
                            Case Else
                        End Select
                    End If
                    ' A configuration, or a missing client record, always gets the suffix "3061".
                    ' A US client with a complete unit gets "3055".
                    If Not bConfig Then
                        If oCommon.clientInfo IsNot Nothing Then
                            ' Outside the US, the suffix depends on the door product type.
                            ' Example: prefix "07-", start 50, and one unit give "07-3050", while
                            ' two or more units give "07-3051".
                            If oCommon.clientInfo.Country.ToString <> "US" Then
                                Select Case ProdType
                                    'sidelite config 4
                                    Case ProductTypes.BigAlum2Panel4Lite, ProductTypes.SingleAlum2Panel4Lite
                                        If w1.NumberOfUnits = 1 Then
                                            ProdCodeAddOn = ProdCodeAddOn & "30" & (def_number_start).ToString
                                        Else
                                            ProdCodeAddOn = ProdCodeAddOn & "30" & (def_number_start + 1).ToString
                                        End If
                                        'Window Inserts
                                    Case ProductTypes.BigAlumMGI, ProductTypes.SingleAlumMGI
                                        ' Window inserts add 4 to the starting number. With start
                                        ' 90 the suffix is "3094".
                                        ProdCodeAddOn = ProdCodeAddOn & "30" & (def_number_start + 4).ToString
                                        'Window Units
                                    Case ProductTypes.SingleAlumWindowCasing, ProductTypes.DoubleAlumWindowCasing, ProductTypes.SingleWoodWindowCasing
                                        ' Window units add 2 for a single unit and 3 otherwise.
                                        ' With start 80 that gives "3082" or "3083".
                                        If w1.NumberOfUnits = 1 Then
                                            ProdCodeAddOn = ProdCodeAddOn & "30" & (def_number_start + 2).ToString
                                        Else
                                            ProdCodeAddOn = ProdCodeAddOn & "30" & (def_number_start + 3).ToString
                                        End If

                                    ' When no window type contained "Door", ProdType is still
                                    ' Blank, so the default suffix "3061" is used.
                                    Case ProductTypes.Blank
                                        ProdCodeAddOn = ProdCodeAddOn & "3061"
                                    ' Any other door type adds no suffix, so the code is only the
                                    ' prefix, which may itself be empty.
                                    Case Else
                                        ProdCodeAddOn = ProdCodeAddOn & ""
                                End Select
                            Else
                                ProdCodeAddOn = ProdCodeAddOn & "3055"
                            End If
                        Else
                            ProdCodeAddOn = ProdCodeAddOn & "3061"
                        End If
                    Else
                        ProdCodeAddOn = ProdCodeAddOn & "3061"
                    End If
                    Dim StoreCode As String = ""
                    Try
                        ' The store code comes from the client's fifth extra field (index 4). Any
                        ' error reading it leaves an empty store code.
                        If oCommon.clientInfo IsNot Nothing AndAlso oCommon.clientInfo.ExtraFields(4) IsNot Nothing Then StoreCode = oCommon.clientInfo.ExtraFields(4).Value
                    Catch ex As Exception

                    End Try
                    ' The built code goes through the replacer together with the store code, and
                    ' its result is stored as the product code.
                    ProdCodeAddOn = HingeProductCodeReplacer(ProdCodeAddOn, StoreCode)
                    oCommon.ProductCode = ProdCodeAddOn
                Else
                End If

            Else
                ' A non-empty code from the hinge routine is used as it is, without the prefix and
                ' suffix logic.
                oCommon.ProductCode = ProdCode

            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True if any window's door or sidelite glass family answer contains "STANDARD", in
    ''' any case. It returns False when there are no windows or the groups are missing.
    ''' </summary>
    Private Function IsStandardGlassSelection(oC As VSACommon) As Boolean
        Dim bIsStandardGlassSelection As Boolean = False

        For i As Integer = 0 To oC.Windows.Count - 1
            If Not oC.Windows(i).QuestionGroups("Door Panel") Is Nothing Then
                If Not oC.Windows(i).QuestionGroups("Door Panel").Questions("Door Glass Family") Is Nothing Then
                    ' "Unanswered" and "No Glass" answers are skipped before the substring test. A
                    ' missing group or question is also skipped.
                    If Not oC.Windows(i).QuestionGroups("Door Panel").Questions("Door Glass Family").CurrentAnswerBackendName = "Unanswered" And
                            Not oC.Windows(i).QuestionGroups("Door Panel").Questions("Door Glass Family").CurrentAnswerBackendName = "No Glass" Then
                        If oC.Windows(i).QuestionGroups("Door Panel").Questions("Door Glass Family").CurrentAnswerBackendName.ToUpper.Contains("STANDARD") Then
                            bIsStandardGlassSelection = True
                        End If
                    End If
                End If
            End If
            If Not oC.Windows(i).QuestionGroups("Sidelite Panel") Is Nothing Then
                If Not oC.Windows(i).QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Family") Is Nothing Then
                    If Not oC.Windows(i).QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Family").CurrentAnswerBackendName = "Unanswered" And
                            Not oC.Windows(i).QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Family").CurrentAnswerBackendName = "No Glass" Then
                        If oC.Windows(i).QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Family").CurrentAnswerBackendName.ToUpper.Contains("STANDARD") Then
                            bIsStandardGlassSelection = True
                        End If
                    End If
                End If
            End If
        Next


        ' The flag only ever changes from False to True, so one matching window decides the
        ' result.
        Return bIsStandardGlassSelection

    End Function
#End Region

End Class
