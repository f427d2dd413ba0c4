' Builds the order description text from the configured window sets. One routine handles part
' orders: it looks each chosen part up in the inventory database and adds quantity, unit and
' colour text. The other handles hinged door units: it walks each window set's main door panel and
' sidelite panel and appends labelled lines in English or French. Both read answers from question
' groups on each window and check TranslateTo to choose labels. The part routine indexes returned
' rows by the lookup query's column order (code, description, purchase description, unit), so the
' two must stay in step. The door routine ends with a tag, overall size, customer-drawing note and
' energy rating lines, which depend on values gathered during its loop.
Imports System.Data.SqlClient

Partial Public Class Description
    Inherits PKLibrary.GeneratedScript_Description

#Region " Constants "

#End Region

#Region "Description Generation "


    ''' <summary>
    ''' Produces the description for part orders by visiting every window in every window set. A
    ''' window contributes only when its search-part question is visible and answered and a search
    ''' result has been chosen. Returns an empty string when no window qualifies.
    ''' </summary>
    Private Function GenerateDescriptionParts(ByVal oCommon As VSACommon) As String

        ' Later windows assign to this rather than append to it, so the text comes from the last
        ' qualifying window, plus any colour text added for that window.
        Dim m_description As String = ""

        For Each ws As Windowset In oCommon.WindowSets
            For Each w As Window In ws.Windows
                'If we are adding Search Parts, then check to see
                'if the question has been configured for display
                If w.QuestionGroups(qgPARTS).Questions("Search Part").Visible = True AndAlso
                   w.QuestionGroups(qgPARTS).Questions("Search Part").CurrentStringValue <> "" Then
                    ' The chosen search result carries the backend code used for the database
                    ' lookup below; an empty backend name skips the lookup but still allows the
                    ' colour and service text.
                    Dim CurrentQuestion As Question = w.QuestionGroups(qgPARTS).Questions("Search Results")

                    'Verify that the part code exists
                    If CurrentQuestion.CurrentAnswer IsNot Nothing Then
                        '#ZALDETIA-11758#New Description - Parts.
                        ' Verify this a CenterPoint Part, if it is then treat the code though lookup as an item number
                        Dim strPartSearch As String = ""
                        'Check Whether its a centerpoint part
                        If CurrentQuestion.CurrentAnswerBackendName <> "" Then
                            ' Defaults to one piece; the quantity question replaces it only when
                            ' it is visible and not 1, and any failure reading it leaves the value
                            ' at 1.
                            Dim PartQuantity As Single = 1
                            ' Get the quantity of parts being Ordered Start.
                            Try
                                ' Exceptions here are swallowed by the surrounding Try, so a
                                ' missing quantity question cannot stop the description from being
                                ' built.
                                If w.QuestionGroups(qgPARTS).Questions("Part Quantity").Visible = True Then
                                    If w.QuestionGroups(qgPARTS).Questions("Part Quantity").CurrentFloatValue <> 1 Then
                                        PartQuantity = w.QuestionGroups(qgPARTS).Questions("Part Quantity").CurrentFloatValue
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            ' Get the quantity of parts being Ordered END.
                            Dim dtResult As DataTable = SearchTrackpointPartCode(CurrentQuestion.CurrentAnswerBackendName)
                            ' Nothing means the lookup failed and was traced; an empty table means
                            ' no match, and both leave the description unchanged at this point.
                            If dtResult IsNot Nothing Then
                                For Each row As DataRow In dtResult.Rows
                                    ' Builds the quantity suffix from the unit column (index 4).
                                    ' Pieces ("EA", in any case) at quantity 1 get no suffix. A
                                    ' quantity of 3 with unit "BOX" gives a line break, " X 3 BOX"
                                    ' and another line break.
                                    Dim strOrderQuantityString As String = ""
                                    ' A null unit converts to an empty string, which is not "EA",
                                    ' so such a row falls into the branch that prints the quantity
                                    ' followed by a blank unit.
                                    If (row(4).ToString().ToUpper() = "EA") And (PartQuantity = 1) Then
                                    ElseIf (row(4).ToString().ToUpper() <> "EA") Then
                                        strOrderQuantityString = vbCrLf & " X " & PartQuantity.ToString() & " " & row(4).ToString() & vbCrLf
                                    Else
                                        ' Pieces with a quantity other than 1 show only the count,
                                        ' e.g. " X 2" with no unit.
                                        strOrderQuantityString = vbCrLf & " X " & PartQuantity.ToString() & vbCrLf
                                    End If

                                    ' Column 1 is the item code, column 3 the purchase description
                                    ' used for French and column 2 the standard description; each
                                    ' row overwrites the text, so with several rows the last one
                                    ' wins.
                                    If TranslateTo = DescriptionLanguage.French Then
                                        m_description = row(1).ToString() + vbCrLf + strOrderQuantityString + vbCrLf + row(3).ToString()
                                    Else
                                        m_description = row(1).ToString() + vbCrLf + strOrderQuantityString + vbCrLf + row(2).ToString()
                                    End If
                                Next
                            End If
                        End If
                        ' Colour and finish text is appended after two line breaks whether or not
                        ' the part lookup ran, and is skipped only when it comes back empty.
                        Dim ColorFinishDesc As String = ""
                        ColorFinishDesc = GenerateDescription_ColorFinish(w)
                        If ColorFinishDesc <> "" Then m_description = m_description & vbCrLf & vbCrLf & ColorFinishDesc
                        'END of #ZALDETIA-11758#
                        If w.QuestionGroups(qgPARTS).Questions("Part_PTODesc") IsNot Nothing AndAlso w.QuestionGroups(qgPARTS).Questions("Part_PTODesc").Visible = True Then
                            ' The presence and visibility of the description question is checked
                            ' first; only then are the part number and category read to decide
                            ' whether this is a service line.
                            Dim SearchPartCode As String = ""
                            Dim SearchPartCategory As String = ""
                            ' If any of these reads or string calls throws, the catch keeps the
                            ' description built so far.
                            Try
                                SearchPartCode = w.QuestionGroups(qgPARTS).Questions("Part Number").CurrentStringValue
                                SearchPartCategory = w.QuestionGroups(qgPARTS).Questions("Part Category").CurrentStringValue
                                ' Matching is case-insensitive on either value, so a category of
                                ' "Service Parts" is enough; Or evaluates both sides even when the
                                ' first is true.
                                If SearchPartCode.ToUpper.Contains("SERVICE") Or SearchPartCategory.ToUpper.Contains("SERVICE") Then
                                    ' A service part replaces the whole text, discarding the
                                    ' looked-up part and colour lines, with a heading followed by
                                    ' the free-text description answer.
                                    m_description = "Service : " & vbCrLf & vbCrLf & w.QuestionGroups(qgPARTS).Questions("Part_PTODesc").CurrentStringValue

                                End If
                            Catch ex As Exception

                            End Try
                        End If 'end part Description Extraction


                    End If
                End If
            Next
        Next
        ' Carries the text from the last qualifying window, or an empty string.
        Return m_description
    End Function

    ''' <summary>
    ''' Looks up a non-deleted inventory item by exact code, with its stock unit of measure.
    ''' Returns Nothing on any error, which it traces, and an empty table when nothing matches.
    ''' </summary>
    Private Function SearchTrackpointPartCode(ByVal PartNumber As String) As DataTable
        ' Stays Nothing unless the query completes and yields a table, which lets the caller tell
        ' a failed lookup from an empty one.
        Dim returnResults As DataTable = Nothing
        Dim tConnection As SqlConnection = Nothing

        Try
            ' The column order is relied on by the caller: index 0 ID, 1 code, 2 description, 3
            ' purchase description, 4 the first stock unit with a conversion factor of 1, or null
            ' when there is none. Deleted items never match, and the code is compared exactly.
            Dim searchQuery As String = "Select ID,code,description,PurchaseDescription2, (Select top 1 [UnitName] from [UnitsOfMeasure] where [IsStockUoM] = 1 and [ConversionFactor] = 1 and [ItemMasterID] = itemmasters.ID) as UOM from itemmasters where code = @PartNumber and ISDeleted = 0"
            Dim strConnection As String = ParadigmPlusAppConfig.CenterpointConnectionString
            ' When the configured connection string contains that text, in any case, it is
            ' replaced by a fixed connection string before connecting.
            If strConnection.ToUpper().Contains("WTSTEST") Then
                strConnection = "server=10.12.23.22\fenmero;uid=FenmeroAdmin;pwd=<password>;database=StandardFENMERO"
            End If
            ' The connection is opened explicitly before the adapter fills, and is closed in the
            ' Finally block below.
            tConnection = New SqlConnection(strConnection)
            tConnection.Open()


            Dim cmd As SqlCommand = New SqlCommand(searchQuery, tConnection)
            ' The part number is sent as a parameter rather than concatenated into the SQL text,
            ' so quotes in a code do not alter the query.
            cmd.Parameters.AddWithValue("@PartNumber", PartNumber)
            Dim ds As DataSet = New DataSet
            Dim localCopy As DataTable = Nothing
            Dim adp As SqlDataAdapter = New SqlDataAdapter(cmd)

            ' A single SELECT yields one table; the checks that follow only guard against an empty
            ' DataSet.
            adp.Fill(ds)
            If (ds Is Nothing = False) AndAlso ds.Tables.Count > 0 Then
                localCopy = ds.Tables(0)
            End If

            If (localCopy Is Nothing = False) Then
                returnResults = localCopy
            End If


        Catch tException As Exception
            ' Errors are traced with the part number and then absorbed, so the method returns
            ' Nothing instead of throwing to the description builder.
            Trace.TraceError("SearchTrackpointPartCode failed for part '" & PartNumber & "': " & tException.ToString())

        Finally
            ' Closes and disposes the connection only if it is still open at this point.
            If tConnection IsNot Nothing AndAlso (tConnection.State = ConnectionState.Open) Then
                tConnection.Close()
                tConnection.Dispose()
                tConnection = Nothing
            End If
        End Try

        ' Nothing on error, otherwise the filled table, which can have zero rows.
        Return returnResults
    End Function

    ''' <summary>
    ''' Produces the description for hinged door units, one block per window set, separated by a
    ''' line break. The shape of each block depends on the product type parsed from the window set.
    ''' Lines shared across window sets (tag, overall size, drawing note and energy ratings) are
    ''' added once after the loop.
    ''' </summary>
    Private Function GenerateDescriptionHinge(ByVal oCommon As VSACommon) As String ' Modified as Part of #ZALDETIA-6943#
        'this function is called from TranslationFrench and TranslationEnglish
        'return the Description

        Dim m_iPartNumber As Integer = 0
        ' Accumulates across all window sets; the line break before each later set keeps the
        ' blocks apart.
        Dim m_description As String = ""
        ' Starts as CompleteUnit and keeps the value from the last window set after the loop. With
        ' no window sets at all, the overall size header is still written.
        Dim m_product As HingeDescriptionType = HingeDescriptionType.CompleteUnit
        Dim bSkipUnit As Boolean = False
        ' The energy rating strings are set only in the CompleteUnit branch and are never reset,
        ' so a later window set keeps an earlier set's value when it has no door or sidelite.
        Dim sEnergySTARDoor As String = ""
        Dim sEnergySTARSidelite As String = ""
        ' Set once any panel in any window set has a customer drawing, and then stays set for the
        ' closing note.
        Dim bDrawingSuppliedByCustomer As Boolean = False
        'First generate a description for each window to be added to the description

        For Each ws As Windowset In oCommon.WindowSets
            If bSkipUnit Then Continue For
            ' Adds a separator only from the second window set on, so the text does not start with
            ' a blank line.
            If m_description.Length > 0 Then

                m_description &= vbCrLf
            End If

            ' The parsed type drives the name line just below and both Select Case blocks further
            ' on.
            m_product = GenerateDescription_Get_unit_type_parser(ws)

            'if we make it here, we are not skipping the current unit
            m_description &= GenerateDescription_Name_and_Series(oCommon, ws, False, m_product) & vbCrLf

            ' Either panel can be Nothing; every branch below tests them separately before use.
            Dim door As Window = GetMainPanel(ws) 'first, get the door panel
            Dim sidelite As Window = GetSidelitePanel(ws) 'get the sidelite panel

            'if either one has been assigned a drawing, flag it
            If isDrawingSuppliedByCustomer(door) = True Then bDrawingSuppliedByCustomer = True
            ' The drawing check is also called with a Nothing sidelite here.
            If isDrawingSuppliedByCustomer(sidelite) = True Then bDrawingSuppliedByCustomer = True

            'if the door panel is nothing and the sidelite is nothing (neither panel will be printed in the report)
            'then we need to advance the sidelite pointer so that sidelite attributes/answers end up in the report
            If sidelite Is Nothing And door Is Nothing Then
                'Verify there is only one window in the window set
                If ws.Windows.Count = 1 Then
                    'Verify that window is an awning transom only
                    If ws.Windows(0).ProductType = ProductTypes.AwningTransomSL Then
                        'Verify that panel generation is not required for this window
                        If Not GenerateDescription_IsPanelNeeded(ws.Windows(0)) Then
                            ' A lone awning transom that needs no panel of its own is treated as
                            ' the sidelite, so its frame, colour and glass still reach the
                            ' description.
                            sidelite = CType(ws.Windows(0), WeltaRia.Window)
                        End If
                    End If
                End If
            End If

            ' CompleteUnit writes the full door, sidelite, frame, hardware and screen lines. Every
            ' other type gathers the same pieces and then prints only the subset that its inner
            ' Select Case allows.
            Select Case m_product
                Case HingeDescriptionType.CompleteUnit

                    ' Blanking out for #ZALDETIA-11593#
                    'and then the unit attributes (like framestyle, finish....)
                    If Not door Is Nothing Then
                        'first the door unit name
                        'the call to this function adds form+series
                        sEnergySTARDoor = GenerateDescription_EnergyStarDoor(door)

                        ' The unit name is immediately followed on the same line by the operation
                        ' and venting text for the whole window set.
                        Dim doorName As String = GenerateDescription_Unit(door)
                        ''handle the operation and vent here until further notice
                        m_description &= doorName & GenerateDescription_OperationVenting2(ws) & vbCrLf

                        'if the window IsTransom, we will need to add the transom base color
                        If IsTransom(door) Then
                            ' The generic answer is trimmed of its leading label before it is
                            ' reprinted. For example, "Base Color White" becomes "White" and is
                            ' written as "Base color : White".
                            Dim transomColor As String = GenerateDescription_Generic("Base Color", door)
                            If TranslateTo = DescriptionLanguage.French Then
                                If Not transomColor = "" Then
                                    ' The French answer has both its prefix and its "de base de
                                    ' l'aluminium" wording removed before the French label is
                                    ' added.
                                    transomColor = transomColor.Replace("Couleur ", "")
                                    transomColor = transomColor.Replace("de base de l'aluminium", "")
                                    m_description &= "Couleur de base : " & transomColor & vbCrLf
                                End If
                            Else
                                If Not transomColor = "" Then
                                    transomColor = transomColor.Replace("Base Color ", "")
                                    m_description &= "Base color : " & transomColor & vbCrLf
                                End If
                            End If
                        End If

                        Dim doorColor As String = ""
                        'now the unit attributes of the door
                        doorColor = GenerateDescription_ColorFinish2(ws, door)
                        Dim glassdoorPanel As String = ""

                        ' Glass and panel text is requested as CompleteUnit regardless of the
                        ' parsed type, which here is always CompleteUnit anyway.
                        glassdoorPanel = GenerateDescription_GlassAndDoorPanel(door, HingeDescriptionType.CompleteUnit)

                        ''if this is a picture window, there will be no door panel groups
                        ''looking for GrillData(new functionality not backwards compatible)
                        Dim grillData As String = GenerateDescription_GetGrilleData(door)
                        ' Grille data is dropped when the presence check fails, so a picture
                        ' window with no grilles prints no grille line.
                        If GenerateDescription_ValidateGrillPresence(door) = False Then grillData = ""

                        ' Labels differ by language, but the values are inserted as returned by
                        ' the helper methods.
                        If TranslateTo = DescriptionLanguage.French Then
                            If Not doorColor = "" Then
                                m_description &= doorColor & vbCrLf
                            End If
                            If Not glassdoorPanel = "" Then m_description &= "Panneau de porte : " & glassdoorPanel & vbCrLf
                            If Not grillData = "" Then m_description &= "Carrelages : " & grillData & vbCrLf
                        Else
                            If Not doorColor = "" Then
                                m_description &= doorColor & vbCrLf
                            End If
                            If Not glassdoorPanel = "" Then m_description &= "Door panel : " & glassdoorPanel & vbCrLf
                            If Not grillData = "" Then m_description &= "Grills : " & grillData & vbCrLf
                        End If
                    End If

                    ' With no door but a sidelite, including the lone awning transom case above,
                    ' the sidelite supplies the unit name, operation and colour lines instead.
                    If door Is Nothing And Not sidelite Is Nothing Then
                        'this is an awning fix (and others that might apply to other
                        'fixed window products)...
                        Dim doorName As String = GenerateDescription_Unit(sidelite)
                        m_description &= doorName & GenerateDescription_OperationVenting2(ws) & vbCrLf

                        Dim doorColor As String = ""
                        'now the unit attributes of the door
                        doorColor = GenerateDescription_ColorFinish2(ws, sidelite)
                        If TranslateTo = DescriptionLanguage.French Then
                            If Not doorColor = "" Then
                                m_description &= doorColor & vbCrLf
                            End If
                        Else
                            If Not doorColor = "" Then
                                m_description &= doorColor & vbCrLf
                            End If
                        End If
                    End If

                    ' Sidelite glass and grilles are written whenever a sidelite exists, after the
                    ' door lines, and the sidelite's energy rating is captured here.
                    If Not sidelite Is Nothing Then
                        sEnergySTARSidelite = GenerateDescription_EnergyStarSidelite(sidelite)
                        Dim sideliteGlass As String = GenerateDescription_GlassAndDoorPanel(sidelite, HingeDescriptionType.CompleteUnit)


                        Dim grillData As String = GenerateDescription_GetGrilleData(sidelite)
                        If GenerateDescription_ValidateGrillPresence(sidelite) = False Then grillData = ""

                        If TranslateTo = DescriptionLanguage.French Then
                            'add the sidelite glass and grill data
                            If Not sideliteGlass = "" Then m_description &= "Panneau Latéral : " & sideliteGlass & vbCrLf
                            If Not grillData = "" Then m_description &= "Carrelages de panneau latéral : " & grillData & vbCrLf

                        Else
                            'add the sidelite glass and grill data
                            If Not sideliteGlass = "" Then m_description &= "Sidelite panel : " & sideliteGlass & vbCrLf
                            If Not grillData = "" Then m_description &= "Sidelite grills : " & grillData & vbCrLf

                        End If

                    End If

                    ''frame and hardware
                    If Not door Is Nothing Then
                        'add door/sidelite frame, hardware and screen
                        Dim fName As String = ""
                        ' This product type uses its own frame routine; every other door uses the
                        ' general one, which covers both the door and the sidelite frames.
                        If door.ProductType = ProductTypes.TopliteHorizontalSlide Then
                            fName = GenerateDescription_Frame2_Toplite(door)
                        Else
                            fName = GenerateDescription_Frame2(door) 'this getsthe complete frame (both door and sidelite frames
                        End If

                        'generate the hardware for the door and for the sidelite,if any
                        Dim hwName As String = ""
                        ' Hardware for the door and any sidelite is combined in one call; the
                        ' sidelite argument may be Nothing.
                        hwName = GenerateDescription_Hardware(door, sidelite, HingeDescriptionType.CompleteUnit)
                        Dim screen As String = GenerateDescription_Generic(qgSCREEN, door)

                        If TranslateTo = DescriptionLanguage.French Then
                            'add the frame, the hardware and the screen
                            If Not fName = "" Then m_description &= "Cadre : " & fName & vbCrLf
                            If Not hwName.Length = 0 Then m_description &= "Quincaillerie : " & hwName & vbCrLf
                            If Not screen.Length = 0 Then m_description &= "Moustiquaire : " & screen & vbCrLf
                        Else
                            'add the frame, the hardware and the screen
                            If Not fName = "" Then m_description &= "Frame : " & fName & vbCrLf
                            If Not hwName.Length = 0 Then m_description &= "Hardware : " & hwName & vbCrLf
                            If Not screen.Length = 0 Then m_description &= "Screen : " & screen & vbCrLf
                        End If
                    ElseIf Not sidelite Is Nothing Then
                        'add the sidelite frame
                        Dim fName As String = ""
                        ' Without a door, frame, hardware and screen come from the sidelite alone,
                        ' and the hardware call gets no second panel.
                        fName = GenerateDescription_Frame2(sidelite)
                        Dim hwName As String = ""
                        hwName = GenerateDescription_Hardware(sidelite, Nothing, m_product)
                        Dim screen As String = GenerateDescription_Generic(qgSCREEN, sidelite)
                        If TranslateTo = DescriptionLanguage.French Then
                            'add the frame, the hardware and the screen
                            If Not fName = "" Then m_description &= "Cadre : " & fName & vbCrLf
                            If Not hwName.Length = 0 Then m_description &= "Quincaillerie : " & hwName & vbCrLf
                            If Not screen.Length = 0 Then m_description &= "Moustiquaire : " & screen & vbCrLf
                        Else
                            'add the frame, the hardware and the screen
                            If Not fName = "" Then m_description &= "Frame : " & fName & vbCrLf
                            If Not hwName.Length = 0 Then m_description &= "Hardware : " & hwName & vbCrLf
                            If Not screen.Length = 0 Then m_description &= "Screen : " & screen & vbCrLf
                        End If
                    End If

                ' All partial-order types, such as panel, frame parts, screen, slab, sweep and
                ' glass, go through this branch.
                Case Else

                    '''''Panel parts for all other cases to appear
                    Dim sFrame As String = ""
                    Dim sHardware As String = ""

                    Dim sScreen As String = ""
                    Dim sDoor As String = ""
                    Dim sSideLite As String = ""
                    Dim sGrills As String = ""
                    Dim sSideLiteGrills As String = ""
                    Dim sColorFinish As String = ""

                    ' The sidelite is read first; the door block below overwrites frame, hardware,
                    ' screen and colour when both exist, so the door takes precedence.
                    If Not sidelite Is Nothing Then
                        If door Is Nothing Then
                            'get the unit type now
                            Dim UnitType As String = GenerateDescription_Get_unit_type(ws)

                            m_description &= UnitType & vbCrLf
                        End If

                        ' Every piece is gathered here even if the inner Select Case later prints
                        ' only part of them.
                        sFrame = GenerateDescription_Frame2(sidelite)
                        sHardware = GenerateDescription_Hardware(sidelite, Nothing, m_product)
                        sScreen = GenerateDescription_Generic(qgSCREEN, sidelite)
                        sSideLite = GenerateDescription_GlassAndDoorPanel(sidelite, m_product)

                        ' Grille failures are absorbed and leave the sidelite grilles blank, so
                        ' the rest of the description is still built.
                        Try
                            sSideLiteGrills = GenerateDescription_GetGrilleData(sidelite)
                            If GenerateDescription_ValidateGrillPresence(sidelite) = False Then sSideLiteGrills = ""
                        Catch ex As Exception

                        End Try

                        ' The colour finish from the sidelite is kept only when there is no door.
                        sColorFinish = GenerateDescription_ColorFinish2(ws, sidelite)
                    End If

                    ' The unit type line is written once: from the door when it exists, otherwise
                    ' from the sidelite block above.
                    If Not door Is Nothing Then
                        Dim UnitType As String = GenerateDescription_Get_unit_type(ws)
                        m_description &= UnitType & vbCrLf

                        ' The door's pieces replace the sidelite's, but sSideLite and
                        ' sSideLiteGrills stay separate and can still be printed.
                        sFrame = GenerateDescription_Frame2(door)
                        sHardware = GenerateDescription_Hardware(door, Nothing, m_product)
                        sScreen = GenerateDescription_Generic(qgSCREEN, door)
                        sDoor = GenerateDescription_GlassAndDoorPanel(door, m_product)

                        Try
                            sGrills = GenerateDescription_GetGrilleData(door)
                            If GenerateDescription_ValidateGrillPresence(door) = False Then sGrills = ""
                        Catch ex As Exception

                        End Try

                        sColorFinish = GenerateDescription_ColorFinish2(ws, door)

                    End If

                    ' Colour finish is written for every non-complete type, before the
                    ' type-specific lines.
                    If Not sColorFinish = "" Then m_description &= sColorFinish & vbCrLf

                    ' The per-type selection decides which of the gathered pieces are printed;
                    ' types not listed print nothing further.
                    Select Case m_product

                        ' Panel-only orders add nothing beyond the unit type and colour lines
                        ' already written.
                        Case HingeDescriptionType.PanelOnly

                        ' All frame-part types print only the frame and hardware lines.
                        Case HingeDescriptionType.FrameOnly, HingeDescriptionType.SillExtension, HingeDescriptionType.Sill, HingeDescriptionType.Head, _
                            HingeDescriptionType.RightJamb, HingeDescriptionType.LeftJamb, HingeDescriptionType.Jambs, HingeDescriptionType.InteriorCapping, _
                            HingeDescriptionType.ExteriorCapping, HingeDescriptionType.LeftPost, HingeDescriptionType.RightPost, HingeDescriptionType.CenterPost, _
                            HingeDescriptionType.Posts, HingeDescriptionType.Brickmould

                            If TranslateTo = DescriptionLanguage.French Then
                                If Not sFrame = "" Then m_description &= "Cadre : " & sFrame & vbCrLf
                                If sHardware.Length > 0 Then m_description &= "Quincaillerie : " & sHardware & vbCrLf
                            Else
                                If Not sFrame = "" Then m_description &= "Frame : " & sFrame & vbCrLf
                                If sHardware.Length > 0 Then m_description &= "Hardware : " & sHardware & vbCrLf
                            End If

                        ' Screen-only orders print just the screen line, and only when it is not
                        ' empty.
                        Case HingeDescriptionType.ScreenOnly
                            If TranslateTo = DescriptionLanguage.French Then
                                If sScreen.Length > 0 Then m_description &= "Moustiquaire : " & sScreen & vbCrLf
                            Else
                                If sScreen.Length > 0 Then m_description &= "Screen : " & sScreen & vbCrLf
                            End If

                        ' Slab orders print the fire rating (when answered), then the door panel,
                        ' grilles, sidelite, sidelite grilles and hardware, each only when not
                        ' empty.
                        Case HingeDescriptionType.SlabOnly
                            If Not door Is Nothing Then
                                'Find the Fire Rated Doors
                                Dim FRQuestion As Question = CSSharedFunctions.GetQuestion(door, qgUNITTYPE, "Fire Rated Door")
                                ' The backend name is compared with "UNANSWERED" so that a
                                ' question left at its default adds no fire rating line.
                                Dim FRAnswer As String = CSSharedFunctions.GetAnswerBackendName(door, qgUNITTYPE, "Fire Rated Door")
                                Dim FireResponse As String = FRQuestion.CurrentAnswer.StringValue
                                Dim UnitTypeAnswer As String = FRQuestion.DisplayName
                                'Verify that the answer is not default value("UNANSWERED")
                                If FRAnswer <> "UNANSWERED" Then
                                    GenerateDescription_QuestionFormatter(qgUNITTYPE, FRQuestion.BackendName, UnitTypeAnswer, FireResponse, FRQuestion.CurrentAnswer.BackendName)

                                    'and then place the answer in the report
                                    If FireResponse <> "" Then
                                        If TranslateTo = DescriptionLanguage.French Then
                                            m_description = m_description _
                                            & TranslateValuetoFrench_Answer(FireResponse) & vbCrLf
                                        Else
                                            m_description = m_description _
                                            & FireResponse & vbCrLf

                                        End If
                                    End If
                                End If
                            End If

                            ' From here the slab lines repeat the layout of the sweep and glass
                            ' case below; each label is chosen by language and the value is
                            ' appended after it.
                            If Not sDoor = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Panneau de porte : "
                                Else
                                    m_description &= "Door panel : "
                                End If
                                m_description &= sDoor & vbCrLf
                            End If

                            If Not sGrills = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Carrelages : "
                                Else
                                    m_description &= "Grills : "
                                End If
                                m_description &= sGrills & vbCrLf
                            End If

                            If Not sSideLite = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Panneau Latéral : "
                                Else
                                    m_description &= "Sidelite panel : "
                                End If
                                m_description &= sSideLite & vbCrLf
                            End If

                            If Not sSideLiteGrills = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Carrelages de panneau latéral : "
                                Else
                                    m_description &= "Sidelite grills : "
                                End If
                                m_description &= sSideLiteGrills & vbCrLf
                            End If

                            If Not sHardware.Length = 0 Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Quincaillerie : " & sHardware & vbCrLf
                                Else
                                    m_description &= "Hardware : " & sHardware & vbCrLf
                                End If
                            End If

                        ' Sweep, glass and glass moulding orders print the same panel, grille,
                        ' sidelite and hardware lines as slabs, but without the fire rating.
                        Case HingeDescriptionType.Sweep, HingeDescriptionType.GlassOnly, HingeDescriptionType.GlassMouldingOnly
                            If Not sDoor = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Panneau de porte : "
                                Else
                                    m_description &= "Door panel : "
                                End If
                                m_description &= sDoor & vbCrLf
                            End If

                            If Not sGrills = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Carrelages : "
                                Else
                                    m_description &= "Grills : "
                                End If
                                m_description &= sGrills & vbCrLf
                            End If

                            If Not sSideLite = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Panneau Latéral : "
                                Else
                                    m_description &= "Sidelite panel : "
                                End If
                                m_description &= sSideLite & vbCrLf
                            End If

                            If Not sSideLiteGrills = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Carrelages de panneau latéral : "
                                Else
                                    m_description &= "Sidelite grills : "
                                End If
                                m_description &= sSideLiteGrills & vbCrLf
                            End If
                            ' Hardware uses a length test here, which for these strings gives the
                            ' same result as the empty-string tests above.
                            If sHardware.Length > 0 Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    m_description &= "Quincaillerie : " & sHardware & vbCrLf
                                Else
                                    m_description &= "Hardware : " & sHardware & vbCrLf
                                End If
                            End If
                            ' Leaves the inner Select explicitly; this has the same effect as
                            ' reaching the end of the case.
                            Exit Select

                        ' Any other type adds nothing beyond the unit type and colour lines.
                        Case Else

                    End Select

            End Select

        Next

        'Now generate the tag
        Dim sTag As String = GenerateDescription_Tag(oCommon)
        ' The tag covers the whole order, so it is generated once from the common data rather than
        ' per window set.
        If Not sTag = "" Then m_description &= vbCrLf & sTag & vbCrLf
        ' A blank line always follows, so the closing sections start on a fresh line even without
        ' a tag.
        m_description &= vbCrLf

        'get the overall tip to tip
        If m_product = HingeDescriptionType.Brickmould Or m_product = HingeDescriptionType.CompleteUnit Then

            ' Unlike the other labels, which test for French, this one tests for English, so any
            ' language other than English gets the French header.
            If TranslateTo = DescriptionLanguage.English Then
                m_description &= "Overall Tip to Tip Frame Size "
            Else
                m_description &= "Dimensions hors-tout du cadre "
            End If

            ' The overall size is written only for Brickmould and CompleteUnit, judged by the last
            ' window set's type.
            m_description &= GenerateDescription_OverallTipToTipSize(oCommon, m_product)

        End If

        'add the drawing supplied by customer
        If bDrawingSuppliedByCustomer = True Then
            ' The drawing note is written once, even when several panels carry drawings.
            If TranslateTo = DescriptionLanguage.French Then
                m_description &= vbCrLf & vbCrLf & "Dessin fourni par le consommateur."
            Else
                m_description &= vbCrLf & vbCrLf & "Drawing supplied by the consumer."

            End If
        End If

        'add the energy star description
        If Not sEnergySTARDoor = "" Then
            ' The door rating holds the last value captured in the loop and is written only when
            ' not empty.
            If TranslateTo = DescriptionLanguage.French Then
                m_description &= vbCrLf & vbCrLf & "EnergySTAR (Porte): " & sEnergySTARDoor
            Else
                m_description &= vbCrLf & vbCrLf & "EnergySTAR (Door): " & sEnergySTARDoor

            End If
        End If

        'add the energy star description
        If Not sEnergySTARSidelite = "" Then
            ' The sidelite rating follows the door rating and is also the last value captured in
            ' the loop.
            If TranslateTo = DescriptionLanguage.French Then
                m_description &= vbCrLf & vbCrLf & "EnergySTAR (Latéral): " & sEnergySTARSidelite
            Else
                m_description &= vbCrLf & vbCrLf & "EnergySTAR (Sidelite): " & sEnergySTARSidelite

            End If
        End If

        ' Returns the concatenated text; it always ends with at least the blank line added after
        ' the tag.
        Return m_description

    End Function

#End Region

End Class 'eof Description class
