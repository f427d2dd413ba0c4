' Sets defaults and hides answers on a window's configuration questions. Branding and
' shipping-method defaults come from Attributes rows in one group ID that match any client
' ('X:ANY'), this customer ('C:') or this client group ('G:'). Each row is kept only if
' ValidateWindowForPreferences accepts its criteria for the window. Sill filtering first picks a
' door program (economy, then commodity stock for either program code, then the standard path) and
' works out an actual jamb depth. Sill-depth and horn-length answers are then hidden against that
' depth. Answers and questions are changed in place on the window passed in, and the clientInfo
' field is read for the customer identity.
Option Strict Off
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports System.Data.OleDb
Imports WeltaRiaAppConfig
Imports System.Data.SqlClient
Imports WeltaRia.Window
Imports System.Math

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Qustion Group Constants"
#End Region

#Region "Branding Filtering"
    ''' <summary>
    ''' Builds (Attr1, Attr3) pairs from the attribute query, but only the first pair's value is
    ''' used. The ORDER BY on Attr1 puts 'C:' rows before 'G:' rows before 'X:ANY' rows, so a
    ''' customer-specific brand beats a client-group brand, which beats the generic one. Internal
    ''' super users skip all defaulting and only get every answer re-shown.
    ''' </summary>
    Public Sub RunBrandingFiltering(ByVal ow As Window)
        ' Evaluated before any query because it decides at the end whether the found preferences
        ' are applied at all.
        Dim InternalSuperUser As Boolean = isInternalSuperUser(ow)
        Dim lstGroupPair As List(Of KeyValuePair(Of String, String))
        Dim CustomerName As String = ""
        Dim ClientGroup As String = ""
        Dim tmpCriteria As String
        ' Every clause of the query filters on this same GroupID, so it selects which attribute
        ' set is read, not a group to leave out.
        Dim Group2Exclude As Integer = 557
        Dim strSQL As String
        Dim dt As DataTable
        Dim ClientCriteria As String
        Dim OtherCustomerCriteria As String

        'Get the Client Information from the Window
        If Not (clientInfo Is Nothing) Then
            If Not (clientInfo.IntegrationID Is Nothing) Then
                CustomerName = clientInfo.IntegrationID.ToUpper
            End If
            ClientGroup = CSSharedFunctions.GetClientGroup(ow)
        End If

        lstGroupPair = New List(Of KeyValuePair(Of String, String))

        ClientCriteria = ""
        ' The customer ID is already upper-cased and its single quotes are doubled so it can sit
        ' inside the SQL literal. An empty ID adds no customer clause.
        If Not CustomerName = "" Then ClientCriteria = " OR (GroupID = " & Group2Exclude.ToString & " AND Attr1 = 'C:" & CustomerName.Replace("'", "''") & "')"

        OtherCustomerCriteria = ""
        ' A group whose name contains OTHER in any case, or that is blank or only spaces, adds no
        ' group clause; for example "Other Dealers" falls back to the generic rows. Both tests are
        ' always evaluated because plain And does not short-circuit.
        If Not ClientGroup.ToUpper.Contains("OTHER") And Not ClientGroup.Replace(" ", "") = "" Then OtherCustomerCriteria = " or (GroupID = " & Group2Exclude.ToString & " and attr1 = 'G:" & ClientGroup.ToUpper.Replace("'", "''") & "')"

        dt = Nothing
        ' The 'X:ANY' rows are always included, and the customer and group clauses are OR-ed onto
        ' them.
        strSQL = "select Attr1, Attr2,Attr3,AttrValue, fldDesc from Attributes " & _
                    "where (GroupID = " & Group2Exclude.ToString & " AND Attr1 = 'X:ANY') " & ClientCriteria & OtherCustomerCriteria

        ' Worked order: rows with Attr1 'C:ACME', 'G:HOME' and 'X:ANY' come back in that order,
        ' and ties within one Attr1 are broken by fldDesc.
        strSQL &= " order by Attr1 ASC, fldDesc ASC"

        'Fill the dataset
        FillAttributeDataset(strSQL, dt)
        ' dt is set to Nothing before the fill, so if it is still Nothing afterwards the row loop
        ' is skipped and no preference is found.
        If Not dt Is Nothing Then
            For Each dr As DataRow In dt.Rows
                ' Column indexes follow the SELECT list: 0 is Attr1, 1 is Attr2, 2 is Attr3 (the
                ' answer name) and 3 is AttrValue. Rows with no answer name are ignored.
                If Not dr(2).ToString = "" Then     'Answer
                    tmpCriteria = ""
                    tmpCriteria = dr(3).ToString
                    'Validate the Window for this attribute group
                    If ValidateWindowForPreferences(ow, dr(1).ToString, tmpCriteria) Then
                        lstGroupPair.Add(New KeyValuePair(Of String, String)(dr(0).ToString, dr(2).ToString))
                    End If
                End If
            Next
        End If

        ' For non-super users the brand is the first validated preference, or a client-group
        ' fallback when none was found.
        If Not InternalSuperUser Then
            Dim strClientsFirstBrand As String = ""
            If lstGroupPair.Count >= 1 Then strClientsFirstBrand = lstGroupPair(0).Value
            'If no prefs found default Branding to Standard
            If strClientsFirstBrand = "" Then
                'RONA NUANCE
                If ClientGroup.Replace(" ", "") = "RONA" Then
                    strClientsFirstBrand = "Nuance"
                    'Coupa is now first brand in Nuance
                ElseIf ClientGroup.Replace(" ", "") = "COUPA" Then
                    strClientsFirstBrand = "Nuance"
                    'LOWES is first brand in Nuance
                ElseIf ClientGroup.Replace(" ", "") = "LOWES" Then
                    strClientsFirstBrand = "Nuance"

                    'Home Hardware
                ElseIf ClientGroup.Replace(" ", "") = "HOME" Then
                    strClientsFirstBrand = "Oreana"

                    'MMR28185 Change KENT Branding from Oreana to Classic
                ElseIf ClientGroup.Replace(" ", "") = "KENT" Then
                    strClientsFirstBrand = "Classic"

                    '20140731 #20022 changes made for PMKR-300
                ElseIf ClientGroup.Replace(" ", "") = "RDQC" Then
                    strClientsFirstBrand = "Nuance"
                Else
                    strClientsFirstBrand = "Standard"
                End If
            End If

            'Set the default
            If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing Then
                If Not ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING) Is Nothing Then
                    'PK-275 Changing Question group from Row settings to unit and changing logic to dynamically change the first brand to be visible for all clients.
                    If ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).CurrentAnswer Is Nothing Then
                        ' An unanswered question gets the brand only if an answer with that exact
                        ' name exists. Otherwise it stays unset, but the visibility pass below
                        ' still runs.
                        If Not ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Answers(strClientsFirstBrand) Is Nothing Then _
                    ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).SetCurrentAnswerByAnswerNameAndAnsweredBy(strClientsFirstBrand, AnsweredBy.RULE)
                    Else
                        ' An existing real answer is never replaced. Only the "Unanswered"
                        ' placeholder is overwritten, and the brand answer is made visible before
                        ' it is selected.
                        If ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).CurrentAnswerBackendName.ToUpper = "UNANSWERED" Then
                            If Not ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Answers(strClientsFirstBrand) Is Nothing Then
                                'Make sure the Answers is visible
                                If Not ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Answers(strClientsFirstBrand).Visible Then _
                                ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Answers.SetVisible(True, strClientsFirstBrand)
                                ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).SetCurrentAnswerByAnswerNameAndAnsweredBy(strClientsFirstBrand, AnsweredBy.RULE)
                            End If
                        End If
                    End If
                    'End Change PK-275
                    'ENF-3389 Change the first brand in the list to be visible and set as the Default Answer
                    'Loop through all the answer and set visibility

                    For Each a As Answer In ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Answers
                        If a.BackendName.ToUpper = "UNANSWERED" Then
                            ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Answers.SetVisible(True, a.BackendName)
                        ElseIf a.BackendName.ToUpper = strClientsFirstBrand.ToUpper Then
                            ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Answers.SetVisible(True, a.BackendName)
                        Else
                            ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Answers.SetVisible(False, a.BackendName)
                        End If
                    Next

                    'set visible back to true for the branding question
                    If Not ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Visible And ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).VisibleAnswerCount > 0 Then
                        ow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__PRODUCT_BRANDING).Visible = True
                    End If
                End If
            End If
        Else
            ' Super users get every branding answer made visible, but only when the question
            ' already has a current answer. With none, the method exits without changing
            ' visibility.
            Dim q As WeltaRia.Question = CSSharedFunctions.GetQuestion(ow, qgUNITTYPE, qUNITTYPE__PRODUCT_BRANDING)
            If Not q Is Nothing Then
                If q.CurrentAnswer Is Nothing Then Exit Sub
                For Each a As Answer In q.Answers
                    q.Answers.SetVisible(True, a.BackendName)
                Next
            End If
        End If
    End Sub
#End Region

#Region "Shipping Method Filtering"
    ''' <summary>
    ''' Runs the same attribute query under a different group ID and keeps every validated answer
    ''' name in query order, customer rows first. The first name that exists on the "Shipping
    ''' Method" question and is currently visible becomes its answer. Visibility is never changed
    ''' here, and if nothing matches, the question is left as it was.
    ''' </summary>
    Public Sub RunShippingMethodFiltering(ByVal ow As Window)
        Dim CustomerName As String = ""
        Dim ClientGroup As String = ""
        Dim tmpCriteria As String
        Dim Group2Exclude As Integer = 580
        Dim strSQL As String
        Dim dt As DataTable
        Dim ClientCriteria As String
        Dim OtherCustomerCriteria As String
        Dim q As WeltaRia.Question
        Dim lstVisibleAnswers As List(Of String)
        Dim tmpAnswer As String

        'Get the Client Information from the Window
        If Not (clientInfo Is Nothing) Then
            If Not (clientInfo.IntegrationID Is Nothing) Then
                CustomerName = clientInfo.IntegrationID.ToUpper
            End If
            ClientGroup = CSSharedFunctions.GetClientGroup(ow)
        End If


        ClientCriteria = ""
        If Not CustomerName = "" Then ClientCriteria = " OR (GroupID = " & Group2Exclude.ToString & " AND Attr1 = 'C:" & CustomerName.Replace("'", "''") & "')"

        OtherCustomerCriteria = ""
        If Not ClientGroup.ToUpper.Contains("OTHER") And Not ClientGroup.Replace(" ", "") = "" Then OtherCustomerCriteria = " or (GroupID = " & Group2Exclude.ToString & " and attr1 = 'G:" & ClientGroup.ToUpper.Replace("'", "''") & "')"

        dt = Nothing
        strSQL = "select Attr1, Attr2,Attr3,AttrValue, fldDesc from Attributes " & _
                    "where (GroupID = " & Group2Exclude.ToString & " AND Attr1 = 'X:ANY') " & ClientCriteria & OtherCustomerCriteria

        strSQL &= " order by Attr1 ASC, fldDesc ASC"

        'Fill the dataset
        FillAttributeDataset(strSQL, dt)
        ' Created before the fill so the later loop runs even when the query returns nothing.
        lstVisibleAnswers = New List(Of String)
        If Not dt Is Nothing Then
            For Each dr As DataRow In dt.Rows
                If Not dr(2).ToString = "" Then     'Answer
                    tmpCriteria = ""
                    tmpCriteria = dr(3).ToString
                    'Validate the Window for this attribute group
                    If ValidateWindowForPreferences(ow, dr(1).ToString, tmpCriteria) Then
                        ' Duplicate names can be added, which does no harm because the selection
                        ' loop stops at the first usable one.
                        lstVisibleAnswers.Add(dr(2).ToString)
                    End If
                End If
            Next
        End If


        q = CSSharedFunctions.GetQuestion(ow, qgUNITTYPE, "Shipping Method")
        If Not q Is Nothing Then
            ' Names are tried in query priority order. A hidden answer is skipped rather than
            ' forced visible, so an earlier filter can veto a preference.
            For Each tmpAnswer In lstVisibleAnswers
                If Not q.Answers(tmpAnswer) Is Nothing AndAlso q.Answers(tmpAnswer).Visible Then
                    q.SetCurrentAnswerByAnswerNameAndAnsweredBy(tmpAnswer, AnsweredBy.RULE)
                    ' Exits straight after the first assignment, so lower-priority preferences are
                    ' never considered.
                    Exit Sub
                End If
            Next

        End If

    End Sub
#End Region

#Region "SIll Filtering Logic"
    ''' <summary>
    ''' Program checks take precedence over sill type: economy doors, then commodity stock for
    ''' either program code, reach their own routines. Only other doors use the sill-type dispatch
    ''' below, which needs a visible, answered sill-type question and a base jamb depth question.
    ''' Any exception there is swallowed, leaving whatever answers were already changed.
    ''' </summary>
    Private Sub FilterSillSize(ByVal oW As Window)
        If isEconomyDoor(oW) Then
            FilterSillSize_Economy(oW)
        ElseIf CSSharedFunctions.isCommodityStockProgram(oW, "ON") Then
            FilterSillSize_CommodityStock(oW)
        ElseIf CSSharedFunctions.isCommodityStockProgram(oW, "QC") Then
            FilterSillSize_CommodityStock(oW)
        Else
            Try
                If Not oW.QuestionGroups(qgFRAME) Is Nothing Then
                    Dim oFrameQG As QuestionGroup = oW.QuestionGroups(qgFRAME)
                    With oFrameQG
                        If Not .Questions(qFRAME__SILL_TYPE) Is Nothing AndAlso .Questions(qFRAME__SILL_TYPE).Visible Then
                            With .Questions(qFRAME__SILL_TYPE)
                                If Not .CurrentAnswer Is Nothing Then
                                    With .CurrentAnswer
                                        If Not oFrameQG.Questions(qFRAME__BASE_JAMB_DEPTH) Is Nothing Then
                                            Dim ActualJambDepth As Single
                                            'Get Jamb Depth including Interior depth
                                            Dim baseJambDepth As Single = oFrameQG.Questions(qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
                                            ActualJambDepth = baseJambDepth
                                            'Check for any other deths included on the jamb
                                            If Not oFrameQG.Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH) Is Nothing AndAlso Not oFrameQG.Questions(qFRAME__JAMB_WIDTH) Is Nothing AndAlso oFrameQG.Questions(qFRAME__JAMB_WIDTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                                                Dim OtherExtendedJambWidth As Single = oFrameQG.Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH).CurrentFloatValue
                                                If Not oFrameQG.Questions(qFRAME__OTHER_JAMB_EXTENSION_DEPTH) Is Nothing AndAlso Not oFrameQG.Questions(qFRAME__OTHER_JAMB_EXTENSION_DEPTH).CurrentAnswer Is Nothing AndAlso Not oFrameQG.Questions(qFRAME__OTHER_JAMB_EXTENSION_DEPTH).CurrentAnswerBackendName.ToUpper = "CUSTOM" AndAlso Not oFrameQG.Questions(qFRAME__OTHER_JAMB_EXTENSION_DEPTH).CurrentAnswerBackendName.ToUpper = "UNANSWERED" Then
                                                    OtherExtendedJambWidth = oFrameQG.Questions(qFRAME__OTHER_JAMB_EXTENSION_DEPTH).CurrentAnswer.FloatValue
                                                End If
                                                ActualJambDepth = OtherExtendedJambWidth
                                            End If

                                            If Not oW.QuestionGroups(qgUNITTYPE) Is Nothing Then
                                                ' Standard sills run the depth filter first and then
                                                ' the horn-length check, so the horn check sees the
                                                ' filtered sill depth. Low-profile sills get only
                                                ' the horn check, two other types get their own
                                                ' routines, and any other type changes nothing.
                                                If .BackendName = "Standard" Then
                                                    FilterSillSize_Standard(oW, oFrameQG, ActualJambDepth, baseJambDepth)
                                                    'PMO 7796 9/20/2013 added logic to use the new Sill Horn Length question for all Sills
                                                    FilterSillHornLength(oW, ActualJambDepth, baseJambDepth)
                                                ElseIf .BackendName = "Handicapped" Then
                                                    FilterSillSize_Handicapped(oFrameQG, ActualJambDepth)
                                                ElseIf .BackendName = "Outswing Butt Sill" Then
                                                    FilterSillSize_ButtSill_Outswing(oFrameQG, ActualJambDepth, baseJambDepth)
                                                ElseIf .BackendName = "Low Profile Sill" Then
                                                    'PMO 7796 9/20/2013 added logic to use the new Sill Horn Length question for all Sills
                                                    FilterSillHornLength(oW, ActualJambDepth, baseJambDepth)
                                                End If
                                            End If
                                        End If
                                    End With
                                End If
                            End With
                        End If
                    End With
                End If

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hides the Sill Horn Length question when the current sill depth does not exceed the actual
    ''' jamb depth, because such a sill cannot stick out past the jamb. Example: depth 6.5625
    ''' against jamb 6.5625 hides it. It only ever hides the question and never shows it again, and
    ''' it does nothing when the question is missing or already hidden.
    ''' </summary>
    Private Sub FilterSillHornLength(ByVal ow As Window, ByVal ActualJambDepth As Single, ByVal baseJambDepth As Single)

        'PMO 7796 9/20/2013 added logic to use the new Sill Horn Length question for all Sills
        'Check the value of Sill Depth and Make the Horn Length Question hidden is Sill Depth < = Jamb Depth
        Dim q As WeltaRia.Question = CSSharedFunctions.GetQuestion(ow, qgFRAME, "Sill Horn Length")
        Dim SillDepthFloatValue As Single
        If Not q Is Nothing AndAlso q.Visible Then
            SillDepthFloatValue = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAME__SILL_DEPTH)
            If SillDepthFloatValue <= ActualJambDepth Then
                q.Visible = False
            End If
        End If
        'End PMO 7796
    End Sub

    ''' <summary>
    ''' For economy doors the sill depth must equal the jamb width. With a positive jamb width, only
    ''' answers whose float matches exactly and whose name has no X stay visible, and the last such
    ''' match in list order becomes the default and current answer. Example: jamb width 4.5625 shows
    ''' a 4.5625 answer and hides a 6.5625 answer.
    ''' </summary>
    Private Sub FilterSillSize_Economy(ByVal ow As Window)
        Dim frmQG As QuestionGroup = ow.QuestionGroups(qgFRAME)
        If Not frmQG Is Nothing Then
            Dim JambWidth As Question = frmQG.Questions(qFRAME__JAMB_WIDTH)
            Dim SillDepth As Question = frmQG.Questions(qFRAME__SILL_DEPTH)
            ' Plain And evaluates both null tests, but AndAlso then stops before reading
            ' CurrentAnswer when there is none, so an unanswered jamb width skips all filtering.
            If Not JambWidth Is Nothing And Not SillDepth Is Nothing AndAlso Not JambWidth.CurrentAnswer Is Nothing Then
                Dim JambWidthFloat As Single
                JambWidthFloat = JambWidth.CurrentAnswer.FloatValue
                If JambWidthFloat > 0 Then
                    'Sill Depth should be set to the same value as Jamb Width
                    Dim tmpAnswer As Answer = Nothing
                    For Each a As WeltaRia.Answer In SillDepth.Answers
                        ' Comparison is exact Single equality, so an answer float that differs
                        ' only in its last digits is hidden.
                        If a.FloatValue <> JambWidthFloat And a.BackendName.ToUpper <> "UNANSWERED" Then
                            a.Visible = False
                        ElseIf a.BackendName.ToUpper = "UNANSWERED" Then
                            ' The placeholder's visibility is left untouched here, unlike the
                            ' no-width branch, which forces it visible.
                            Continue For
                        ElseIf a.BackendName.ToUpper.Contains("X") Then
                            a.Visible = False
                        Else
                            tmpAnswer = a
                            a.Visible = True
                        End If
                    Next
                    If Not tmpAnswer Is Nothing Then
                        SillDepth.SetDefaultAndCurrentAnswer(tmpAnswer.BackendName, False)
                    End If
                Else
                    'Disaply all answers except BM and X answers
                    For Each a As WeltaRia.Answer In SillDepth.Answers
                        ' A jamb width of zero or less (for example an answer without a float
                        ' value) falls back to a fixed set: every 4.5625 answer, 6.5625 answers
                        ' without X in the name, and the placeholder.
                        If a.FloatValue = 4.5625 Then
                            a.Visible = True
                        ElseIf a.FloatValue = 6.5625 Then
                            If a.BackendName.ToUpper.Contains("X") Then
                                a.Visible = False
                            Else
                                a.Visible = True
                            End If

                        ElseIf a.BackendName.ToUpper = "UNANSWERED" Then
                            a.Visible = True
                        Else
                            a.Visible = False
                        End If
                    Next
                End If
            End If
        End If
    End Sub


    'PK-6579 change Sill filtering logic for commodity Stock to be the same as Economy
    Private Sub FilterSillSize_CommodityStock(ByVal ow As Window)
        ' Same scheme as economy, but the expected sill depth is the jamb width plus 1.5 whenever
        ' the brickmould/nail-fin question has any real answer other than None. Example: jamb
        ' 5.0625 with brickmould expects 6.5625, and X answers at that depth are then hidden.
        Dim frmQG As QuestionGroup = ow.QuestionGroups(qgFRAME)
        If Not frmQG Is Nothing Then
            Dim JambWidth As Question = frmQG.Questions(qFRAME__JAMB_WIDTH)
            Dim SillDepth As Question = frmQG.Questions(qFRAME__SILL_DEPTH)
            Dim BrickmouldFinQuestion As Question = frmQG.Questions(qFRAME__BRICKMOULD_OR_NAIL_FIN)
            ' Looked up by literal name. A missing horn question only skips the horn-answer step.
            Dim SillHornQuestion As Question = frmQG.Questions("Sill Horn Length")

            If Not JambWidth Is Nothing And Not SillDepth Is Nothing AndAlso Not JambWidth.CurrentAnswer Is Nothing Then
                Dim JambWidthFloat As Single = JambWidth.CurrentAnswer.FloatValue
                Dim ExpectedWidthForCommodityStock As Single = JambWidthFloat
                ' Unanswered, None, or no answer at all leaves the expected depth equal to the
                ' jamb width.
                If Not BrickmouldFinQuestion Is Nothing AndAlso Not BrickmouldFinQuestion.CurrentAnswer Is Nothing Then
                    If Not BrickmouldFinQuestion.CurrentAnswerBackendName.ToUpper = "UNANSWERED" Then
                        If Not BrickmouldFinQuestion.CurrentAnswerBackendName.ToUpper = "NONE" Then
                            ExpectedWidthForCommodityStock += 1.5
                        End If
                    End If
                End If
                ' A jamb width of 0 with brickmould still gives 1.5, which is above zero, so this
                ' branch runs and hides every answer that is not exactly 1.5.
                If ExpectedWidthForCommodityStock > 0 Then
                    'Sill Depth should be set to the same value as Jamb Width
                    Dim tmpAnswer As Answer = Nothing
                    For Each a As WeltaRia.Answer In SillDepth.Answers
                        If a.FloatValue <> ExpectedWidthForCommodityStock And a.BackendName.ToUpper <> "UNANSWERED" Then
                            a.Visible = False
                        ElseIf a.BackendName.ToUpper = "UNANSWERED" Then
                            Continue For
                        ElseIf a.BackendName.ToUpper.Contains("X") And a.FloatValue = 6.5625 Then
                            a.Visible = False
                        Else
                            tmpAnswer = a
                            a.Visible = True
                        End If
                    Next
                    If Not tmpAnswer Is Nothing Then
                        SillDepth.SetDefaultAndCurrentAnswer(tmpAnswer.BackendName, False)
                        ' Once a matching sill depth is set, the horn answer "Flush with Jamb" is
                        ' hidden. If no answer matched, horn answers are left alone.
                        If Not SillHornQuestion Is Nothing Then
                            SillHornQuestion.Answers.SetVisible(False, "Flush with Jamb")
                        End If
                    End If
                Else
                    'Disaply all answers except BM and X answers
                    For Each a As WeltaRia.Answer In SillDepth.Answers
                        If a.FloatValue = 4.5625 Then
                            a.Visible = True
                        ElseIf a.FloatValue = 6.5625 Then
                            If a.BackendName.ToUpper.Contains("X") Then
                                a.Visible = False
                            Else
                                a.Visible = True
                            End If
                        ElseIf a.BackendName.ToUpper = "UNANSWERED" Then
                            a.Visible = True
                        Else
                            a.Visible = False
                        End If
                    Next
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Derives the interior extension only for the "Other (Jamb Extension Included)" jamb width and
    ''' otherwise treats it as 0. It then routes on swing and brickmould: inswing with a real
    ''' brickmould answer, inswing without one, or any non-inswing. Exceptions, such as a missing
    ''' unit-type group or a missing "Brickmould or Nail Fin" question, are swallowed.
    ''' </summary>
    Private Sub FilterSillSize_Standard(ByVal oW As Window, ByVal oFrameQG As QuestionGroup, ByVal ActualJambDepth As Single, ByVal baseJambDepth As Single)
        Try
            Dim oInteriorExtension As Single = 0
            Dim oExteriorExtension As Single = 0
            If Not oFrameQG.Questions(qFRAME__CUSTOM_INTERIOR_JAMB_EXTENSION_DEPTH) Is Nothing AndAlso Not oFrameQG.Questions(qFRAME__JAMB_WIDTH) Is Nothing AndAlso oFrameQG.Questions(qFRAME__JAMB_WIDTH).CurrentAnswerBackendName = "Other (Jamb Extension Included)" Then
                oInteriorExtension = oFrameQG.Questions(qFRAME__CUSTOM_INTERIOR_JAMB_EXTENSION_DEPTH).CurrentFloatValue
                'Assume the Exterior Extension is as determined in the base rule
                oExteriorExtension = ActualJambDepth - oInteriorExtension - baseJambDepth
            End If
            ' Compared exactly with "Inswing", so any other value, including Unanswered, takes the
            ' outswing route.
            Dim strSwingOrientation As String = oW.QuestionGroups(qgUNITTYPE).Questions(qSWINGORIENTATION).CurrentAnswerBackendName
            If strSwingOrientation = "Inswing" Then
                'WIll be expecting an odd BM answer to apply
                If Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "Unanswered" And Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "None" And Not oFrameQG.Questions("Brickmould or Nail Fin").CurrentAnswerBackendName = "Nail Fin Only" Then
                    FilterSillSize_Standard_Inswing_WithBM(oW, oFrameQG, ActualJambDepth, baseJambDepth, oInteriorExtension)
                Else
                    FilterSillSize_Standard_Inswing_NoBM(oW, oFrameQG, ActualJambDepth, baseJambDepth, oInteriorExtension)
                End If
            Else
                FilterSillSize_Standard_Outswing(oFrameQG, ActualJambDepth, baseJambDepth, oInteriorExtension)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Hides sill-depth answers that do not fit an inswing frame with brickmould. All filtering
    ''' needs the sill-extended question, and answers are only hidden here, never re-shown.
    ''' </summary>
    Private Sub FilterSillSize_Standard_Inswing_WithBM(ByVal ow As Window, ByVal oFrameQG As QuestionGroup, ByVal ActualJambDepth As Single, ByVal baseJambDepth As Single, ByVal oInteriorExtension As Single)
        Try
            Dim blnBigUnit As Boolean = False
            'Check to see if the Overall Frame Width is > 148" else the next thing is evaluating to true and is a bad thing
            If Not ow.ParentWindowset Is Nothing AndAlso Not ow.ParentWindowset.Dimensions("Overall Frame Width") Is Nothing AndAlso ow.ParentWindowset.Dimensions("Overall Frame Width").Value > 148 Then
                'If Overall Frame Width > 148" Then BigUnit and can accomodate the 5.5625 Sill
                blnBigUnit = True
            End If
            Dim origJambDepth As Single = ActualJambDepth
            If Not oFrameQG.Questions(qFRAME__SILL_EXTENDED_TO_SIT_BRICKMOULD) Is Nothing Then
                Dim oSillExtend As Question = oFrameQG.Questions(qFRAME__SILL_EXTENDED_TO_SIT_BRICKMOULD)
                'If a window does not have an interior jamb extension means the brickmould is hitting the wall.
                If (ActualJambDepth - oInteriorExtension) > 10 Then
                    oSillExtend.Answers("Sill extended to sit brickmould").Visible = False
                End If
                ' The unadjusted depth is kept because the base-jamb rule below compares against
                ' the frame before the brickmould allowance.
                Dim origActualJambDepth As Single = ActualJambDepth
                ' Example: actual 6.5625 becomes 7.8125 when the sill is extended to sit the
                ' brickmould, or 6.8125 otherwise.
                If oSillExtend.CurrentAnswerBackendName = "Sill extended to sit brickmould" Then
                    'Add 1.25" (Standard has 3/4" Brickmould and 1/2 BMF)
                    ActualJambDepth = ActualJambDepth + 1 + 0.25
                Else
                    'Propose so that the Sill sks out 1/2" past the brickmould but still sits brickmould
                    'No longer applying 1/2" Exterior Extension
                    ActualJambDepth += 0.25
                End If
                If Not oFrameQG.Questions(qFRAME__SILL_DEPTH) Is Nothing Then
                    With oFrameQG.Questions(qFRAME__SILL_DEPTH)
                        'baseSillValue will represent how many inches the BaseJambDepth is.
                        Dim baseSillValue As Single = baseJambDepth
                        For Each a As WeltaRia.Answer In .Answers
                            If a.BackendName.ToUpper <> "UNANSWERED" Then
                                Dim sillValue As Single = a.FloatValue
                                Dim BrickmouldExtension As Single = 0
                                Dim BackendName As String = a.BackendName


                                If BackendName.Contains("w/ ") AndAlso BackendName.Contains(" Extended") Then

                                    ' This reads the text between "w/ " and " Extended" in the
                                    ' answer name, drops the inch marks and converts the fraction.
                                    ' The brickmould extension is then taken off before the answer
                                    ' is compared to the base jamb. A name with "w/ " but no "
                                    ' Extended" is taken as having no extension.
                                    Dim strTmp As String = BackendName.Substring(BackendName.IndexOf("w/ ") + "w/ ".Length, BackendName.IndexOf(" Extended") - (BackendName.IndexOf("w/ ") + "w/ ".Length))
                                    BrickmouldExtension = CSSharedFunctions.frac2dec(strTmp.Replace("""", ""))

                                End If
                                ' Net depth is the answer's float minus its named brickmould
                                ' extension. Example: a 7.0625 answer named with a 1/2" extension
                                ' nets 6.5625 against the base.
                                sillValue -= BrickmouldExtension


                                'Hide jambs smaller than base jamb.
                                If sillValue < baseSillValue Then
                                    a.Visible = False
                                ElseIf sillValue <> baseSillValue AndAlso baseJambDepth <> origActualJambDepth - oInteriorExtension Then
                                    'If all are set the same a value for base Jamb Width can not be equal to oActualJamb Depth - oInteriorExtension
                                    a.Visible = False
                                ElseIf oSillExtend.CurrentAnswerBackendName = "Sill extended to sit brickmould" AndAlso (ActualJambDepth - a.FloatValue) > 0 AndAlso (ActualJambDepth - a.FloatValue) < 0.25 Then
                                    'PMO 9893 extend sill must be at least 1/4" past interior
                                    a.Visible = False
                                ElseIf oSillExtend.CurrentAnswerBackendName = "Sill extended to sit brickmould" AndAlso a.FloatValue < ActualJambDepth Then
                                    a.Visible = False
                                End If
                            End If
                        Next
                    End With
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
