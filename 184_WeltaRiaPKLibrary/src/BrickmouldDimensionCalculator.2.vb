' Reacts after a window question changes. For non-series-20 windows it adjusts polygon frame
' height from the sill, defaults sidelite glass on door-with-sidelite configurations, and mirrors
' a changed door-panel glass answer onto the matching sidelite question. For service-part windows
' it drives the parts search and fills the parts questions from matching item-master rows. On
' every change it then works out a production line code and lead time from attribute rows, and
' fills in empty client pricebook settings. The parts helpers depend on a fixed column order in
' the item-master query, and the lead-time helpers on the "prefix|kind|..." layout of the
' attribute keys.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports WeltaRia.SettingsEngine

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region " CONSTANTS "



#End Region

#Region " QUESTION RESPONSE"

    ''' <summary>
    ''' Runs the base handler first, so everything below sees the base class's changes. The
    ''' service-part, lead-time and pricebook steps run after the series check, so they apply to
    ''' every series.
    ''' </summary>
    Public Overrides Sub AfterWindowQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow)

        ' The counter is stopped before the service-part, lead-time and pricebook work, so only
        ' the base call and the series-dependent block are timed.
        Dim PerformanceCounter As CommonLibrary.ParadigmPerformance = CreateStartPerformanceCounter(window, "PK210 - AfterWindowQuestionChangeLogic", "")

        MyBase.AfterWindowQuestionChangeLogic(NewQuestion, OldQuestion, window)

        If window.SeriesID <> 20 Then

            'Code below will add frame offset to window dimensions

            Dim FrameheightOffSet As Integer = 0
            Dim FramewidthOffSet As Integer = 0
            ' The sill-based height change only applies to polygon shapes of the three- and
            ' four-sash or lite product types.
            If window.Shape = WindowTypes.Polygon And (window.ProductType = ProductTypes.FourSash Or window.ProductType = ProductTypes.FourLite Or window.ProductType = ProductTypes.ThreeSash Or window.ProductType = ProductTypes.ThreeLite) Then
                If NewQuestion.BackendName = qFRAME__JAMB_THICKNESS Then
                End If
                If NewQuestion.BackendName = qFRAME__SILL_TYPE Then
                    ' Runs only when the changed question is the sill type; other question changes
                    ' add the starting zero offset.
                    CalculateFrameHeightBasedOnSill(window, FrameheightOffSet)
                End If

                window.Dimensions(qDIMENSION__FRAME_HEIGHT).Value += FrameheightOffSet
                window.Dimensions(qDIMENSION__FRAME_WIDTH).Value += FramewidthOffSet
            End If

            ' Sidelite glass defaults work across the whole window set, so they are skipped for a
            ' window that has no parent set.
            If window.ProductConfiguration = ProductConfigurations.SingleDoorWithSidelites Or window.ProductConfiguration = ProductConfigurations.DoubleDoorWithSidelites Then
                If window.ParentWindowset IsNot Nothing Then DefaultSideliteGlassFromDoorQuestionChange(NewQuestion, window.ParentWindowset)
            End If


            If NewQuestion.BackendName = "Anti-Warp Reinforcement" Then
                Dim AntiWarpAnswers As String = ""
            End If


            'Sidelite question response
            If NewQuestion IsNot OldQuestion Then
                ' Mirrors a door-panel answer onto the sidelite panel. It needs both groups, and
                ' only fires when the changed question's backend name also appears in the
                ' door-panel group.
                Dim qgDoorAssembly As QuestionGroup = window.QuestionGroups(qgDOORPANEL)
                Dim qgSideliteAssembly As QuestionGroup = window.QuestionGroups(qgSIDELITEPANEL)
                If qgDoorAssembly IsNot Nothing AndAlso qgSideliteAssembly IsNot Nothing Then
                    For Each doorQ As Question In qgDoorAssembly.Questions
                        If doorQ.BackendName = NewQuestion.BackendName Then
                            ' By default the sidelite twin is found by prefixing "Sidelite " to
                            ' the door question's backend name. The Select below can replace or
                            ' clear that lookup.
                            Dim sideliteQuestion As Question = qgSideliteAssembly.Questions("Sidelite " & NewQuestion.BackendName)
                            ' Glass family maps to its own sidelite question. The listed
                            ' glass-name questions keep the prefixed lookup. Any other door
                            ' question is not mirrored.
                            Select Case NewQuestion.BackendName
                                Case qDOORPANELGLASSFAMILY
                                    sideliteQuestion = qgSideliteAssembly.Questions(qSIDELITEGLASSFAMILY)
                                Case qDOORPANELGLASSNOVATECH, qDOORPANELGLASSTRIMLITE, "Masonite Glass Name", qDOORPANELGLASSVITREART, "Verre Select Name", qDOORPANELGLASSCAMING, "Glass Moulding"

                                Case Else
                                    sideliteQuestion = Nothing
                            End Select
                            ' The answer is matched by backend name. It is copied only if the
                            ' sidelite question has that answer and it is visible, and it is
                            ' recorded as a system answer, not a customer one.
                            If sideliteQuestion IsNot Nothing Then
                                If NewQuestion.CurrentAnswer IsNot Nothing Then
                                    Dim sideliteAnswer As Answer = sideliteQuestion.Answers(NewQuestion.CurrentAnswerBackendName)
                                    If sideliteAnswer IsNot Nothing AndAlso sideliteAnswer.Visible Then window.TrackQuestionChange(sideliteQuestion, sideliteAnswer, AnsweredBy.System)
                                End If
                            End If
                            ' Stops after the first door-panel question with the same backend
                            ' name, so at most one sidelite question changes per call.
                            Exit For
                        End If
                    Next
                End If
            End If

        End If
        If Not PerformanceCounter Is Nothing Then PerformanceCounter.Stop()

        If window.ProductType = ProductTypes.ServicePart Then


            ' Manufacturer users keep the part search editable and get live database results. Any
            ' other user, including when UserObject is Nothing, gets a locked search and only the
            ' stored part number.
            Dim bIsmanufacure As Boolean = False
            If UserObject IsNot Nothing Then
                If UserObject.Manufacturer = True Then bIsmanufacure = True
            End If


            ' Forces category, number and length to be visible and locked before the search is
            ' evaluated.
            PreparePartsQuestions(window)
            Dim PartNumberSearch As String = ""
            If window.QuestionGroups.Item(qgParts).Questions("Search Part").Visible Then
                If bIsmanufacure = False Then window.QuestionGroups.Item(qgParts).Questions("Search Part").Locked = True
                If window.QuestionGroups.Item(qgParts).Questions("Search Part").CurrentStringValue <> "" Then
                    PartNumberSearch = window.QuestionGroups.Item(qgParts).Questions("Search Part").CurrentStringValue
                    Dim qPartResult As Question = window.QuestionGroups.Item(qgParts).Questions("Search Results")
                    ' If a part number is already stored but no result is selected, the search
                    ' runs first so the answers exist. The stored number is then selected, and the
                    ' search runs again so the details come from the row that matches the current
                    ' answer.
                    If window.QuestionGroups.Item(qgParts).Questions("Part Number").CurrentStringValue <> "" And window.QuestionGroups.Item(qgParts).Questions("Search Results").CurrentAnswer Is Nothing Then
                        Dim PartNumberName As String = window.QuestionGroups.Item(qgParts).Questions("Part Number").CurrentStringValue
                        ' PopulatePartsSearch returns at once unless the manufacturer flag is
                        ' true, so for other users these calls change nothing.
                        PopulatePartsSearch(PartNumberSearch, qPartResult, window, bIsmanufacure)
                        SelectAnswer(qPartResult, PartNumberName)
                        PopulatePartsSearch(PartNumberSearch, qPartResult, window, bIsmanufacure)
                    Else
                        PopulatePartsSearch(PartNumberSearch, qPartResult, window, bIsmanufacure)
                    End If
                End If
                ' For non-manufacturers the stored part number becomes the only selectable result.
                ' An answer is added only when the list holds a single entry, then it is set as
                ' default and current, and the search stays locked.
                If bIsmanufacure = False Then
                    Dim qPartResult As Question = window.QuestionGroups.Item(qgParts).Questions("Search Results")

                    Dim PartNumberName As String = window.QuestionGroups.Item(qgParts).Questions("Part Number").CurrentStringValue
                    If qPartResult.Answers.Count = 1 Then
                        Dim AwareAnswer As New ParadigmPlus.Answer(PartNumberName, True, PartNumberName, PartNumberName)
                        qPartResult.Answers.Add(AwareAnswer)
                    End If
                    qPartResult.SetDefaultAndCurrentAnswer(PartNumberName, False)
                    window.QuestionGroups.Item(qgParts).Questions("Search Part").Locked = True
                End If
            Else
                ' The search question is hidden here, but non-manufacturers still get the stored
                ' part number pinned as the result.
                If bIsmanufacure = False Then
                    Dim qPartResult As Question = window.QuestionGroups.Item(qgParts).Questions("Search Results")

                    Dim PartNumberName As String = window.QuestionGroups.Item(qgParts).Questions("Part Number").CurrentStringValue
                    If qPartResult.Answers.Count = 1 Then
                        Dim AwareAnswer As New ParadigmPlus.Answer(PartNumberName, True, PartNumberName, PartNumberName)
                        qPartResult.Answers.Add(AwareAnswer)
                    End If
                    qPartResult.SetDefaultAndCurrentAnswer(PartNumberName, False)
                    window.QuestionGroups.Item(qgParts).Questions("Search Part").Locked = True
                End If
            End If


        End If


        ' Any failure while working out lead time, such as a missing question group or attribute
        ' table, is swallowed so the question change still completes.
        Try
            Dim LeadTimeResult As KeyValuePair(Of String, Integer) = GenerateLineProductionTime(window)
            ' Zero or negative days leave both lead-time questions untouched. The method's
            ' defaults of seven or two days normally keep this above zero.
            If LeadTimeResult.Value > 0 Then
                Dim CheckVal As Integer = LeadTimeResult.Value
                If Not window.QuestionGroups(qgUNITTYPE).Questions("Production Lead Time") Is Nothing Then window.QuestionGroups(qgUNITTYPE).Questions("Production Lead Time").CurrentStringValue = LeadTimeResult.Value.ToString()
                If Not window.QuestionGroups(qgUNITTYPE).Questions("Lead Time Codes") Is Nothing Then window.QuestionGroups(qgUNITTYPE).Questions("Lead Time Codes").CurrentStringValue = LeadTimeResult.Key

            End If
        Catch ex As Exception

        End Try

        ' Runs after the lead-time step for every question change, and covers all windows of the
        ' parent, not just this one.
        If Not window.ParentCommon Is Nothing Then SetPricebookFlags(window.ParentCommon)
    End Sub

#End Region

#Region " NEW Get Frame Logic"

    ''' <summary>
    ''' Applies only the first grille app whose GAI is zero, then returns. Windows with no grille
    ''' apps are left alone.
    ''' </summary>
    Private Sub ForceGrillReset(ByVal ow As Window)
        If ow IsNot Nothing AndAlso ow.AllGrilleApps IsNot Nothing Then
            For Each oGA As AGrilleApp In ow.AllGrilleApps
                If oGA.GAI = 0 Then
                    ow.GrilleEngine.ApplyGrilleAppToWindow(ow, oGA)
                    Exit Sub
                End If
            Next
        End If
    End Sub

    Private Sub SetPricebookFlags(ByVal oCommon As VSACommon)
        For Each ow As Window In oCommon.Windows

            Dim qClient As Question = CSSharedFunctions.GetQuestion(ow, qgUnitType, qUNITTYPE_CLIENT_PRICEBOOK_SETTINGS)
            ' Only empty values are filled, so a value a user or earlier pass set is never
            ' overwritten.
            If qClient IsNot Nothing AndAlso qClient.CurrentStringValue = "" Then
                qClient.CurrentStringValue = CSSharedFunctions.GetClientPriceBookSettings(oCommon)
                ' "NONE" marks that lookup already ran and found nothing, so later calls see a
                ' non-empty value and do not query again.
                If qClient.CurrentStringValue = "" Then qClient.CurrentStringValue = "NONE"
            End If

        Next
    End Sub
#End Region

#Region "Service Parts"


    Private Function isSelectedPartForService(ByVal PartCategory As String, ByVal PartNumber As String) As Boolean
        isSelectedPartForService = False
        ' Case-insensitive substring test on both inputs, so "Service Kit" or "ABC-service" both
        ' match. Either argument being Nothing throws.
        If PartCategory.ToUpper.Contains("SERVICE") Or PartNumber.ToUpper.Contains("SERVICE") Then
            isSelectedPartForService = True
        End If
    End Function

    ''' <summary>
    ''' Picks the first answer whose backend name equals AnswerBack, ignoring case. If none match,
    ''' the current answer is unchanged. Errors such as a Nothing AnswerBack are swallowed.
    ''' </summary>
    Private Sub SelectAnswer(ByVal oq As Question, ByVal AnswerBack As String)
        Try
            If oq IsNot Nothing Then
                For Each at As Answer In oq.Answers
                    If at.BackendName.ToUpper = AnswerBack.ToUpper Then
                        oq.CurrentAnswer = at
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Group and question names are literal here. Each of the three questions is skipped if
    ''' missing, but a missing "Parts" group throws.
    ''' </summary>
    Private Sub PreparePartsQuestions(ByRef ow As Window)
        If Not ow.QuestionGroups.Item("Parts").Questions("Part Category") Is Nothing Then
            ow.QuestionGroups.Item("Parts").Questions("Part Category").Locked = True
            ow.QuestionGroups.Item("Parts").Questions("Part Category").Visible = True
        End If
        If Not ow.QuestionGroups.Item("Parts").Questions("Part Number") Is Nothing Then
            ow.QuestionGroups.Item("Parts").Questions("Part Number").Locked = True
            ow.QuestionGroups.Item("Parts").Questions("Part Number").Visible = True
        End If
        If Not ow.QuestionGroups.Item("Parts").Questions("Part Length") Is Nothing Then
            ow.QuestionGroups.Item("Parts").Questions("Part Length").Locked = True
            ow.QuestionGroups.Item("Parts").Questions("Part Length").Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the search result answers from item-master codes matching CurrentSearch, then
    ''' pushes the chosen row's category, code and length into the parts questions. IsManufacturer
    ''' false makes it do nothing.
    ''' </summary>
    Private Sub PopulatePartsSearch(ByVal CurrentSearch As String, ByRef DestinationQuestion As Question, ByRef ow As Window, Optional ByVal IsManufacturer As Boolean = True)
        If IsManufacturer Then
            Dim oanswerlist As AnswerList = DestinationQuestion.Answers.GetVisibleAnswers
            ' Users type "*" as the wildcard; it becomes the SQL LIKE "%".
            If CurrentSearch.Contains("*") Then CurrentSearch = CurrentSearch.Replace("*", "%")
            ' A search made only of wildcards, or empty, would match every part, so it is ignored
            ' and the existing answers are kept.
            If CurrentSearch.Replace("%", "") <> "" Then
                ' The pattern is wrapped so it matches anywhere in the code: "ABC" becomes
                ' "%ABC%", and "*12" becomes "%12" and then "%12%".
                If Not CurrentSearch.StartsWith("%") Then CurrentSearch = "%" & CurrentSearch
                If Not CurrentSearch.EndsWith("%") Then CurrentSearch = CurrentSearch & "%"
                Dim dt As DataTable = SearchTrackpointPartCode(CurrentSearch)
                ' Walks backwards so RemoveAt does not shift indexes not yet visited. Only the
                ' "Unanswered" placeholder survives.
                For q As Integer = DestinationQuestion.Answers.Count - 1 To 0 Step -1
                    If DestinationQuestion.Answers(q).BackendName <> "Unanswered" Then
                        DestinationQuestion.Answers.RemoveAt(q)
                    End If
                Next
                DestinationQuestion.Answers.SetVisible(True, "Unanswered")
                If Not dt Is Nothing Then
                    Dim sOBSOLETE As String = ""
                    Dim ucsPartNumber As String = ""
                    Dim sDescription As String = ""
                    Dim iIndex As Integer = 0

                    ' Column positions follow the SELECT in SearchTrackpointPartCode: 1 code, 2
                    ' description, 3 Category, 4 Length. So sOBSOLETE receives the category and
                    ' sDescription the length.
                    For Each dr As DataRow In dt.Rows
                        Dim PartAnswer As New Answer(dr.Item(1).ToString, True, dr.Item(1).ToString, dr.Item(1).ToString)
                        PartAnswer.HelpDescription = dr.Item(2).ToString
                        DestinationQuestion.Answers.Add(PartAnswer)
                        ' The first row's details are always captured. A later row whose code
                        ' equals the current answer overwrites them, so the details follow the
                        ' selected part when it is present.
                        If DestinationQuestion.CurrentAnswerBackendName = dr.Item(1).ToString Or iIndex = 0 Then
                            ucsPartNumber = dr.Item(1).ToString
                            sOBSOLETE = dr.Item(3).ToString
                            sDescription = dr.Item(4).ToString
                        End If
                        iIndex += 1
                        ' iIndex counts rows added, so the loop stops once 151 rows are in the
                        ' list.
                        If iIndex > 150 Then Exit For
                    Next
                    If DestinationQuestion.VisibleAnswerCount() > 0 Then DestinationQuestion.Visible = True
                    ' If the previous answer is no longer in the list, a single-row result is
                    ' auto-selected as a customer answer. Zero or several rows leave no part
                    ' chosen.
                    If DestinationQuestion.Answers(DestinationQuestion.CurrentAnswerBackendName) Is Nothing Then
                        If iIndex > 1 Or iIndex = 0 Then
                            ucsPartNumber = ""
                        Else
                            DestinationQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy(ucsPartNumber, AnsweredBy.Customer)
                        End If
                    End If

                    ' Clears the answer and blanks the details when no part was settled on.
                    ' Otherwise it writes the captured row. If the query returned Nothing, none of
                    ' this runs and the old details stay.
                    If DestinationQuestion.CurrentAnswer IsNot Nothing Then
                        If ucsPartNumber = "" Then
                            DestinationQuestion.CurrentAnswer = Nothing
                            SetPartDetails("", "", 0, ow)
                        Else
                            ' Val reads only a period as the decimal mark, so "12,5" is turned
                            ' into "12.5" to give 12.5 and not 12.
                            SetPartDetails(sOBSOLETE, ucsPartNumber, Val(sDescription.Replace(",", ".")), ow)

                        End If
                    Else
                        SetPartDetails("", "", 0, ow)

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Locks every visible, unlocked question in the named group. Hidden questions keep their
    ''' state, and errors such as a missing group are swallowed.
    ''' </summary>
    Private Sub LockQuestionGroup(ByVal Ow As Window, ByVal QuestionGroup As String)
        Try
            If Not Ow Is Nothing AndAlso Not Ow.QuestionGroups(QuestionGroup) Is Nothing Then
                For Each Q As Question In Ow.QuestionGroups(QuestionGroup).Questions
                    If Q.Visible = True AndAlso Q.Locked = False Then Q.Locked = True
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Category and number are shown, locked and set. Length is locked and set, but its visibility
    ''' is left as it is.
    ''' </summary>
    Private Sub SetPartDetails(ByVal CategoryName As String, ByVal PartNumber As String, ByVal PartLength As Double, ByRef ow As Window)
        If Not ow.QuestionGroups.Item("Parts").Questions("Part Category") Is Nothing Then
            If Not ow.QuestionGroups.Item("Parts").Questions("Part Category").Visible Then ow.QuestionGroups.Item("Parts").Questions("Part Category").Visible = True
            ow.QuestionGroups.Item("Parts").Questions("Part Category").Visible = True
            ow.QuestionGroups.Item("Parts").Questions("Part Category").Locked = True
            ow.QuestionGroups.Item("Parts").Questions("Part Category").CurrentStringValue = CategoryName
        End If
        If Not ow.QuestionGroups.Item("Parts").Questions("Part Number") Is Nothing Then
            If Not ow.QuestionGroups.Item("Parts").Questions("Part Number").Visible Then ow.QuestionGroups.Item("Parts").Questions("Part Number").Visible = True
            ow.QuestionGroups.Item("Parts").Questions("Part Number").Visible = True
            ow.QuestionGroups.Item("Parts").Questions("Part Number").Locked = True
            ow.QuestionGroups.Item("Parts").Questions("Part Number").CurrentStringValue = PartNumber
        End If
        If Not ow.QuestionGroups.Item("Parts").Questions("Part Length") Is Nothing Then
            ow.QuestionGroups.Item("Parts").Questions("Part Length").Locked = True
            ow.QuestionGroups.Item("Parts").Questions("Part Length").CurrentFloatValue = PartLength
        End If
    End Sub

    ''' <summary>
    ''' Returns the rows whose code matches the LIKE pattern, or Nothing when the query fails; any
    ''' exception is swallowed.
    ''' </summary>
    Private Function SearchTrackpointPartCode(ByVal PartNumber As String) As DataTable
        Dim oDtReturn As DataTable = Nothing
        Dim oCon As SqlClient.SqlConnection = Nothing
        Try
            ' The column order here is what PopulatePartsSearch indexes by position. Codes
            ' containing "inventory" and deleted rows are excluded.
            Dim getPartcode As String = "Select ID,code,description,Category,Length from itemmasters where code like @PartNumber and not code like '%inventory%' and ISDeleted = 0"
            Dim connectionString As String = ParadigmPlusAppConfig.CenterpointConnectionString
            If connectionString.ToUpper.Contains("WTSTEST") Then connectionString = "server=10.12.23.22\fenmero;uid=FenmeroAdmin;pwd=<password>;database=StandardFENMERO"
            oCon = New SqlClient.SqlConnection(connectionString)
            oCon.Open()
            Dim sSQLpartcode As SqlClient.SqlCommand
            sSQLpartcode = New SqlClient.SqlCommand(getPartcode, oCon)
            ' The pattern, wildcards included, is bound as a parameter, not joined into the SQL
            ' text.
            sSQLpartcode.Parameters.AddWithValue("@PartNumber", PartNumber)
            Dim oDs As New DataSet
            Dim datatblDumy As DataTable = Nothing
            Dim oDa As New SqlClient.SqlDataAdapter(sSQLpartcode)
            oDa.Fill(oDs)
            If Not oDs Is Nothing AndAlso oDs.Tables.Count > 0 Then datatblDumy = oDs.Tables(0)
            If Not datatblDumy Is Nothing Then oDtReturn = datatblDumy
        Catch ex As Exception
        Finally
            ' The connection is closed and disposed only if it reached the Open state; a failed
            ' Open leaves nothing to close.
            If oCon IsNot Nothing AndAlso oCon.State = ConnectionState.Open Then
                oCon.Close()
                oCon.Dispose()
                oCon = Nothing
            End If
        End Try
        SearchTrackpointPartCode = oDtReturn
    End Function

#End Region

#Region "Lite Production Time"

    ''' <summary>
    ''' Starts from the "Regular" line and seven days, then raises the days to the largest value of
    ''' any matching attribute rule. It gathers every distinct non-Regular line code into a
    ''' "|"-joined list.
    ''' </summary>
    Private Function GenerateLineProductionTime(ByVal ow As Window) As KeyValuePair(Of String, Integer)
        'Returns the line for production and takt time for which production is planed to take place

        Dim LineCode As String = "Regular"
        Dim TaktTime As Integer = 7 'defaulting to 7 days.
        Dim AttrPrefix As String = ""
        Dim AttrExtraFilter As String = ""

        ' The prefix picks which attribute rules apply to the product family. Rules prefixed "A|"
        ' are read for every product type.
        Select Case ow.ProductType
            Case ProductTypes.ServicePart
                ' Service parts start from a two-day baseline, not seven.
                TaktTime = 2
                AttrPrefix = "Y|"
                ' AND binds tighter than OR in SQL, so this filter ends up on the "A|" branch
                ' only. It drops shared rules whose value is PAINT.
                AttrExtraFilter = " and not attrvalue = 'PAINT' "
            Case ProductTypes.FourSash, ProductTypes.Hinged, ProductTypes.FourLite, ProductTypes.EuroSquareSingleDr, ProductTypes.EuroRadiusSingleDr, ProductTypes.ThreeSash, ProductTypes.ThreeLite
                AttrPrefix = "H|"
            Case ProductTypes.TwoLiteWithoutGrids, ProductTypes.ThreeLiteWithoutGrids, ProductTypes.FourLiteWithoutGrids, ProductTypes.TwoSash
                AttrPrefix = "S|"
            Case ProductTypes.FireMonogram
                AttrPrefix = "T|"
            Case ProductTypes.BalcaChassis
                AttrPrefix = "S|"
            Case Else 'Slider Defaults
                AttrPrefix = "H|"
        End Select

        ' Columns come back as attr1 (rule key), attr2, attr3, AttrValue (line code) and flddesc
        ' (days), in that order, which the loop reads by index.
        Dim NewSQL As String = "select Attr1, attr2, attr3, AttrValue, flddesc from attributes where groupid = 538 and attr1 like '" & AttrPrefix & "%' or groupid = 538 and attr1 like 'A|%' " & AttrExtraFilter & " order by attr1"


        Dim LineDT As DataTable = Nothing
        FillAttributeDataset(NewSQL, LineDT)

        ' A Nothing table throws here and is caught by the caller's Try.
        For Each dr As DataRow In LineDT.Rows
            If dr IsNot Nothing Then
                ' Keys look like "H|QUEST|question|answer": the second field picks the rule kind
                ' and the rest are its arguments.
                Dim fields() As String = dr(0).ToString.Split("|")
                If fields.Length > 2 Then
                    Select Case fields(1).ToString.ToUpper
                        Case "QUEST"
                            ' QUEST and DIM rules need four fields. Shorter keys are skipped, not
                            ' failed.
                            If fields.Length < 4 Then Continue For
                            Dim SLAResult As KeyValuePair(Of String, Integer) = GenerateLineProductionTimeQuestionEvaluation(ow, fields(2).ToString, fields(3).ToString, dr(1).ToString, dr(2).ToString, dr(3).ToString, Val(dr(4).ToString))
                            ' Days only ever go up, so the result is the slowest matching rule.
                            ' Rules at 7 with a baseline of 7 change nothing.
                            If SLAResult.Value > TaktTime Then TaktTime = SLAResult.Value
                            ' Example: "Regular" with key "Paint" becomes "Paint", and a later
                            ' "Grid" gives "Paint|Grid". A repeat "Paint", or any key whose text
                            ' already appears in LineCode, is skipped, and "Regular" is never
                            ' appended.
                            If Not LineCode.Contains(SLAResult.Key) Then
                                If LineCode <> "Regular" Then
                                    If SLAResult.Key <> "Regular" Then LineCode = LineCode & "|" & SLAResult.Key
                                Else
                                    If SLAResult.Key <> "Regular" Then LineCode = SLAResult.Key
                                End If
                            End If
                        Case "DIM"
                            If fields.Length < 4 Then Continue For
                            Dim SLAResult As KeyValuePair(Of String, Integer) = GenerateLineProductionTimeDimensionEvaluation(ow, fields(2).ToString, fields(3).ToString, dr(1).ToString, dr(2).ToString, dr(3).ToString, Val(dr(4).ToString))
                            If SLAResult.Value > TaktTime Then TaktTime = SLAResult.Value
                            If Not LineCode.Contains(SLAResult.Key) Then
                                If LineCode <> "Regular" Then
                                    If SLAResult.Key <> "Regular" Then LineCode = LineCode & "|" & SLAResult.Key
                                Else
                                    If SLAResult.Key <> "Regular" Then LineCode = SLAResult.Key
                                End If
                            End If
                        ' GRILLS rules only need the third field, so three-field keys are enough.
                        Case "GRILLS"
                            Dim SLAResult As KeyValuePair(Of String, Integer) = GenerateLineProductionTimeGrillsEvaluation(ow, fields(2).ToString, dr(1).ToString, dr(2).ToString, dr(3).ToString, Val(dr(4).ToString))
                            If SLAResult.Value > TaktTime Then TaktTime = SLAResult.Value
                            If Not LineCode.Contains(SLAResult.Key) Then
                                If LineCode <> "Regular" Then
                                    If SLAResult.Key <> "Regular" Then LineCode = LineCode & "|" & SLAResult.Key
                                Else
                                    If SLAResult.Key <> "Regular" Then LineCode = SLAResult.Key
                                End If
                            End If
                        ' The third key field is read as a number and compared with the window's
                        ' series. Matching rows take their line code and days straight from
                        ' AttrValue and flddesc.
                        Case "SERIES"
                            If ow.SeriesID = Val(fields(2).ToString) Then

                                If Val(dr(4).ToString) > TaktTime Then TaktTime = Val(dr(4).ToString)
                                If Not LineCode.Contains(dr(3).ToString) Then
                                    If LineCode <> "Regular" Then
                                        If dr(3).ToString <> "Regular" Then LineCode = LineCode & "|" & dr(3).ToString
                                    Else
                                        If dr(3).ToString <> "Regular" Then LineCode = dr(3).ToString
                                    End If
                                End If
                            End If
                        ' Only 4LITE, 3LITE and 2LITE are recognised, each mapping to the
                        ' without-grids product type. Any other text never matches.
                        Case "PRODUCTTYPE"
                            Dim ProdType As String = fields(2).ToString.ToUpper
                            Dim IsProdTypeFound As Boolean = False
                            Select Case ProdType
                                Case "4LITE"
                                    If ow.ProductType = ProductTypes.FourLiteWithoutGrids Then IsProdTypeFound = True
                                Case "3LITE"
                                    If ow.ProductType = ProductTypes.ThreeLiteWithoutGrids Then IsProdTypeFound = True
                                Case "2LITE"
                                    If ow.ProductType = ProductTypes.TwoLiteWithoutGrids Then IsProdTypeFound = True
                            End Select
                            If IsProdTypeFound = True Then
                                If Val(dr(4).ToString) > TaktTime Then TaktTime = Val(dr(4).ToString)
                                If Not LineCode.Contains(dr(3).ToString) Then
                                    If LineCode <> "Regular" Then
                                        If dr(3).ToString <> "Regular" Then LineCode = LineCode & "|" & dr(3).ToString
                                    Else
                                        If dr(3).ToString <> "Regular" Then LineCode = dr(3).ToString
                                    End If
                                End If
                            End If
                    End Select

                End If
            End If
        Next
        ' The custom-properties step below gets LineCode and TaktTime after all attribute rules
        ' have been applied.
        LineDT.Dispose()

        'Does the customer/client have any problems that cause a regular?


        GenerateLineProductionCustomProperties(ow, LineCode, TaktTime)

        ' Guards against an empty code, for example after the custom-properties step, so callers
        ' always receive a named line.
        If LineCode = "" Then LineCode = "Regular"
        GenerateLineProductionTime = New KeyValuePair(Of String, Integer)(LineCode, TaktTime)
    End Function

#End Region

End Class
