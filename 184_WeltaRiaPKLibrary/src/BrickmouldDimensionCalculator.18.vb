' Narrows which answers a door panel or sidelite panel shows for glass size, energetic glass,
' glass strength and steel slab, and which answers the unit level fiberglass manufacturer and
' texture questions show. Most of these filters follow one path. IsSidelite picks the door-panel
' or sidelite-panel group and question names. Current answers of related questions become "and
' attrN = '...'" clauses of a SELECT on the Attributes table, which FillAttributeDataset loads
' into a DataTable. The question then hides all answers, shows "Unanswered" and re-shows each
' answer whose backend name matches a returned row, ignoring case. The V2 glass filters share
' lookup group 559 and the code from PanelToSizeFilterGlassSTD_GenerateLookupCode, and the energy
' filter reads the glass size answer, so its result depends on what the size filter left selected.
' The texture filter ends by syncing the texture across the window set and handing it to the
' sidelite type filtering.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.WizLibrary
Imports WeltaRia.Utilities
Imports WeltaRia.Utilities.ProcessUtilities

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Questions & Variables"

    'Door Panel    

    'SIDELITE SECTION STARTS HERE
#End Region

    '*********************************************************************************
    'Name:  PanelToSizeFilterGlassSTDGlassSizeV2
    'Type:  Private Sub
    'Parameters:
    '           sourceWindow as Window
    '               The window for which the filtering is taking place
    '           IsSidelite as Boolean
    '               True if the window is a sidelite
    '               False if the window is not a sidelite
    '
    'Description: Changes the STD Glass Size Lookup
    '
    'ASSUMPTIONS:
    'Created:  Createded to support PC00042127 - 6/25/2008

    '*********************************************************************************
    Private Sub PanelToSizeFilterGlassSTDGlassSizeV2(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        ' Shows on the panel glass size question only sizes that are attr3 of group 559 rows for
        ' the lookup code and strength, and that also appear among group 24 values for the door
        ' size; for series 20 the attr3 must equal the door size instead, and if almost nothing
        ' remains visible, Custom is shown and the custom width and height are filled from the
        ' door size and locked.
        Dim strTemp As String
        Dim FilterSQL As String
        Dim DoorSize As String
        Dim qPanelGlassSize As Question = Nothing
        Dim qPanelStrength As Question = Nothing
        Dim qPanelFiberTexture As Question = Nothing
        Dim strPanelFiberglassTextureQ As String

        Dim strGroup As String = ""
        Dim strGlassSizeQ As String = ""
        Dim strStrengthQ As String = ""
        strPanelFiberglassTextureQ = ""

        Dim strPanelFiberglassManufacturerQ As String = ""
        ' Group 559 is read by the final query here and is the same group the energy V2 and
        ' strength V2 filters query, which keeps their attr1/attr2/attr3 columns consistent across
        ' the three filters.
        Dim LookupGroupID As Integer = 559

        ' Every later GetQuestion and GetAnswerBackendName call uses strGroup and these names, so
        ' the whole method works on one panel only, never on both door and sidelite at once.
        If IsSidelite Then
            strGroup = qgSIDELITEPANEL
            strGlassSizeQ = qSIDELITEGLASSSIZE
            strStrengthQ = qSIDELITEGLASS_STRENGTH
            strPanelFiberglassTextureQ = qSIDELITEFIBERGLASSSLABTEXTURE
            strPanelFiberglassManufacturerQ = qSIDELITEFIBERGLASSSLABMANUFACTURER

        Else
            strGroup = qgDOORPANEL
            strGlassSizeQ = qDOORPANELGLASSSIZE
            strStrengthQ = qDOORPANELGLASS_STRENGTH
            strPanelFiberglassTextureQ = qDOORPANELFIBERGLASSSLABTEXTURE
            strPanelFiberglassManufacturerQ = qDOORPANELFIBERGLASSSLABMANUFACTURER
        End If

        DoorSize = ""

        ' Series 20 passes False to GetDoorSize and all other series pass True; the returned text
        ' is the attr1 key of group 24 below and, for series 20, also the glass size itself and
        ' the source of the custom width and height.
        If sourceWindow.SeriesID = 20 Then
            DoorSize = GetDoorSize(sourceWindow, False)
        Else
            DoorSize = GetDoorSize(sourceWindow, True)
        End If
        ' Base subquery listing distinct group 24 attrvalue entries for the door size; single
        ' quotes are doubled so a size such as 2'0 becomes 2''0 inside the literal and the string
        ' stays closed.
        FilterSQL = "Select distinct attrvalue from attributes where groupid = 24 and attr1 = '" & Replace(DoorSize, "'", "''") & "'"

        qPanelGlassSize = GetQuestion(sourceWindow, strGroup, strGlassSizeQ)
        qPanelStrength = GetQuestion(sourceWindow, strGroup, strStrengthQ)

        strTemp = ""

        ' Only fiberglass slabs get the extra texture and manufacturer narrowing; for other slabs
        ' FilterSQL stays the plain group 24 subquery.
        If IsFiberglassSlab(sourceWindow) Then
            ' With internal options the texture comes from the panel group's own texture question,
            ' otherwise from the unit level texture question in the unit type group.
            If IsInternalOptionsEnabled(sourceWindow) Then
                qPanelFiberTexture = GetQuestion(sourceWindow, strGroup, strPanelFiberglassTextureQ)
            Else
                qPanelFiberTexture = sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE)
            End If

            If Not qPanelFiberTexture Is Nothing Then
                If Not qPanelFiberTexture.CurrentAnswer Is Nothing Then
                    Dim strPanelFiberglassTexture As String = ""
                    Dim strPanelFiberglassManufacturer As String = ""
                    strPanelFiberglassTexture = ""
                    strPanelFiberglassTexture = qPanelFiberTexture.CurrentAnswerBackendName.ToUpper()
                    strPanelFiberglassManufacturer = GetAnswerBackendName(sourceWindow, strGroup, strPanelFiberglassManufacturerQ)


                    ' An Unanswered texture is turned into an empty string, so the attr3 clauses
                    ' below compare against '' rather than the word itself.
                    If strPanelFiberglassTexture.ToUpper = "UNANSWERED" Then strPanelFiberglassTexture = ""

                    ' Two clauses are added. The first keeps group 24 rows whose attr1 is an attr2
                    ' of group 25 rows for this size, where those rows' attrvalue is a group 446
                    ' attr1 matching size, texture (attr3) and manufacturer (flddesc). The second
                    ' keeps rows whose attrvalue is an attr2 of group 26 rows matching group 446
                    ' by size and texture only.
                    FilterSQL = FilterSQL & " and attr1 in  (select distinct attr2 from attributes where groupid = 25 and attr2 = '" & Replace(DoorSize, "'", "''") & "'" & _
                            " and attrvalue in (select distinct attr1 from attributes where groupid = 446 and attr2 = '" & Replace(DoorSize, "'", "''") & "'" & _
                                    " and attr3 = '" & Replace(strPanelFiberglassTexture, "'", "''") & "' and flddesc = '" & Replace(strPanelFiberglassManufacturer, "'", "''") & "')) and AttrValue in (select distinct Attr2 from Attributes where GroupID = 26 and AttrValue in (select distinct attr1 from attributes where groupid = 446 and attr2 = '" & Replace(DoorSize, "'", "''") & "'" & _
                            " and attr3 = '" & Replace(strPanelFiberglassTexture, "'", "''") & "'" & _
                            "))"
                End If
            End If
        End If

        ' Both the glass size and strength questions must exist; if either is missing the glass
        ' size answers are left exactly as they were.
        If Not qPanelGlassSize Is Nothing And Not qPanelStrength Is Nothing Then
            Dim SQL As String
            Dim FilterDoorStrength As String
            Dim FilterDoorSize As String
            FilterDoorSize = ""
            FilterDoorStrength = ""


            ' The lookup code from PanelToSizeFilterGlassSTD_GenerateLookupCode is matched against
            ' attr1 of group 559, with quotes doubled like the door size.
            FilterDoorSize = " and attr1 = '" & Replace(PanelToSizeFilterGlassSTD_GenerateLookupCode(sourceWindow, IsSidelite), "'", "''") & "'"

            'if we are in direct set sidelite mode, there is no strength question
            'so we should not check for the presence of strength as a filter attribute
            If Not qPanelStrength.CurrentAnswer Is Nothing Then
                ' A hidden strength question matches group 559 rows stored with 'N/A' in attr2, a
                ' visible one matches its backend name, and a strength with no current answer adds
                ' no clause at all.
                If Not qPanelStrength.Visible Then
                    FilterDoorStrength = " and attr2 = 'N/A'"
                Else
                    FilterDoorStrength = " and attr2 = '" & qPanelStrength.CurrentAnswerBackendName.Replace("'", "''") & "'"
                End If
            End If

            ' With internal options both the lookup code and strength clauses are dropped, so any
            ' group 559 attr3 that also passes FilterSQL qualifies.
            If IsInternalOptionsEnabled(sourceWindow) Then
                FilterDoorSize = ""
                FilterDoorStrength = ""
            End If

            ' With a lookup code and a visible Tempered strength, for example, the query reads
            ' SELECT DISTINCT attr3 from Attributes where groupid = 559 and attr1 = '<code>' and
            ' attr2 = 'Tempered' and attr3 in (<FilterSQL>).
            SQL = "SELECT DISTINCT attr3 from Attributes where groupid = " & LookupGroupID.ToString & _
                  FilterDoorSize & FilterDoorStrength & " and attr3 in (" & FilterSQL & ")"

            ' For series 20 the query is rebuilt so attr3 must equal the door size, which discards
            ' the group 24 subquery and any fiberglass clauses built above.
            If sourceWindow.SeriesID = 20 Then
                SQL = "SELECT DISTINCT attr3 from Attributes where groupid = " & LookupGroupID.ToString & _
                      FilterDoorSize & FilterDoorStrength & " and attr3 = '" & Replace(DoorSize, "'", "''") & "'"
            End If

            Dim datTemp As System.Data.DataTable = Nothing
            ' FillAttributeDataset fills datTemp through its reference argument; the Nothing check
            ' further down is what handles it coming back unset.
            FillAttributeDataset(SQL, datTemp)

            '10/2/2008 Replaced GetVisibleAnswers
            Dim listAnswers As AnswerList = qPanelGlassSize.Answers
            Dim i As Integer = 0
            ' listAnswers holds the full answer list, not the visible ones, so answers hidden by
            ' an earlier pass can come back; hiding everything first means only Unanswered, Custom
            ' under internal options, and query matches end up visible.
            qPanelGlassSize.HideAllAnswers()
            qPanelGlassSize.Answers.SetVisible(True, "Unanswered")
            If IsInternalOptionsEnabled(sourceWindow) Then
                qPanelGlassSize.Answers.SetVisible(True, "Custom")
            End If

            If Not datTemp Is Nothing Then
                For Each r As System.Data.DataRow In datTemp.Rows
                    If Not r Is Nothing Then
                        ' Rows holding 'N/A' are never shown as sizes, even when an answer with
                        ' that backend name exists.
                        If r(0).ToString <> "N/A" Then
                            For i = 0 To listAnswers.Count - 1
                                ' A returned value is shown only when some answer's backend name
                                ' equals it ignoring case, so rows with no matching answer are
                                ' ignored.
                                If listAnswers(i).BackendName.ToUpper = r(0).ToString.ToUpper Then
                                    qPanelGlassSize.Answers.SetVisible(True, r(0).ToString)
                                End If
                            Next i
                        End If
                    End If
                Next
            End If

            If sourceWindow.SeriesID = 20 Then
                ' After the loop above at least Unanswered is visible, so a count of one or less
                ' means the query matched no size for this series 20 door, and Custom becomes the
                ' way to choose one.
                If qPanelGlassSize.VisibleAnswerCount <= 1 Then
                    qPanelGlassSize.Answers.SetVisible(True, "Custom")
                    If True Then
                        Dim strGlassSizeWidth As String = ""
                        Dim strGlassSizeHeight As String = ""
                        ' If the door size has no "X", IndexOf returns -1, Substring throws, and
                        ' the empty Catch leaves the custom width and height as they were.
                        Try

                            ' Width is the text before the character in front of "X", and height
                            ' is the text after "X". For a door size "22 X 64", IndexOf gives 3,
                            ' so width is "22" and height is " 64"; Val then turns these into 22
                            ' and 64.
                            strGlassSizeWidth = DoorSize.Substring(0, DoorSize.IndexOf("X") - 1)
                            strGlassSizeHeight = DoorSize.Substring(DoorSize.IndexOf("X"))
                            strGlassSizeHeight = strGlassSizeHeight.Replace("X", "")

                            ' The door panel custom width and height names are looked up inside
                            ' strGroup, which is the sidelite group when IsSidelite is true;
                            ' Locked stops the user from changing the values taken from the door
                            ' size.
                            If Not sourceWindow.QuestionGroups(strGroup).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH) Is Nothing Then
                                sourceWindow.QuestionGroups(strGroup).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH).CurrentFloatValue = Val(strGlassSizeWidth)
                                sourceWindow.QuestionGroups(strGroup).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH).Locked = True
                            End If
                            If Not sourceWindow.QuestionGroups(strGroup).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT) Is Nothing Then
                                sourceWindow.QuestionGroups(strGroup).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT).CurrentFloatValue = Val(strGlassSizeHeight)
                                sourceWindow.QuestionGroups(strGroup).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT).Locked = True
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' The glass size question is forced visible so the Custom answer and its
                    ' locked size can be seen.
                    If Not qPanelGlassSize.Visible Then qPanelGlassSize.Visible = True
                End If
            End If

        End If
    End Sub

    '*********************************************************************************
    'Name:  PanelToSizeFilterGlassSTDGlassEnergy
    'Type:  Private Sub
    'Parameters:
    '           sourceWindow as Window
    '               The window for which the filtering is taking place
    '           IsSidelite as Boolean
    '               True if the window is a sidelite
    '               False if the window is not a sidelite
    '
    'Description: Filters the Energy Glass Options based on the STD Glass Strength
    '
    'ASSUMPTIONS: Setting the QuestionGroup and Question properties once the window has been obtained is valid
    'Created:  Migrated 2/08/06
    'Modified:  4/1/2006
    '*********************************************************************************
    Private Sub PanelToSizeFilterGlassSTDGlassEnergy(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        ' Works only for economy doors and the ON or QC commodity stock programs. It narrows the
        ' energetic glass answers to fldDesc entries of group 545 or 546 rows that match the
        ' current family, method, type and size answers, and leaves the question untouched
        ' otherwise.
        Dim qPanelGlassFamily As Question = Nothing
        Dim qPanelGlassSize As Question = Nothing
        Dim qPanelGlassEnergy As Question = Nothing
        Dim qPanelGlassType As Question = Nothing
        Dim qPanelGlassMethod As Question = Nothing

        qPanelGlassSize = Nothing
        qPanelGlassEnergy = Nothing

        Dim strGroup As String = ""
        Dim strQuestionMethod As String = ""
        Dim strQuestionFamily As String = ""
        Dim strQuestionType As String = ""
        Dim strQuestionSize As String = ""
        Dim strQuestionEnergyGlass As String = ""
        Dim LookupGroupID As Integer = 545

        If IsSidelite Then
            strGroup = qgSIDELITEPANEL
            ' Method, type and energetic glass questions are found by literal question text here,
            ' while family and size use the shared constants.
            strQuestionMethod = "Sidelite Standard Glazing Method"
            strQuestionFamily = qSIDELITEGLASSFAMILY
            strQuestionType = "Sidelite Standard Glazing Type"
            strQuestionSize = qSIDELITEGLASSSIZE
            strQuestionEnergyGlass = "Sidelite Energetic Glass"
        Else
            strGroup = qgDOORPANEL
            strQuestionMethod = "Standard Glazing Method"
            strQuestionFamily = qDOORPANELGLASSFAMILY
            strQuestionType = "Standard Glazing Type"
            strQuestionSize = qDOORPANELGLASSSIZE
            strQuestionEnergyGlass = "Energetic Glass"
        End If

        Dim bIsOn As Boolean = False
        ' The checks run in order, so a window that is both an economy door and in a commodity
        ' program reads group 545; ON and QC both read group 546.
        If isEconomyDoor(sourceWindow) Then
            bIsOn = True : LookupGroupID = 545
        ElseIf isCommodityStockProgram(sourceWindow, "ON") Then
            bIsOn = True : LookupGroupID = 546
        ElseIf isCommodityStockProgram(sourceWindow, "QC") Then
            bIsOn = True : LookupGroupID = 546
        End If

        If bIsOn Then
            qPanelGlassFamily = GetQuestion(sourceWindow, strGroup, strQuestionFamily)
            qPanelGlassMethod = GetQuestion(sourceWindow, strGroup, strQuestionMethod)
            qPanelGlassType = GetQuestion(sourceWindow, strGroup, strQuestionType)
            qPanelGlassSize = GetQuestion(sourceWindow, strGroup, strQuestionSize)
            qPanelGlassEnergy = GetQuestion(sourceWindow, strGroup, strQuestionEnergyGlass)

            ' All five questions must exist; if any is missing, the energetic glass answers keep
            ' their current visibility.
            If Not qPanelGlassMethod Is Nothing And Not qPanelGlassFamily Is Nothing _
            And Not qPanelGlassType Is Nothing And Not qPanelGlassSize Is Nothing _
            And Not qPanelGlassEnergy Is Nothing Then
                Dim SQL As String
                Dim FilterMethod As String
                Dim FilterFamily As String
                Dim FilterType As String
                Dim FilterSize As String

                FilterMethod = "" : FilterFamily = "" : FilterType = "" : FilterSize = ""

                'this code allows interaction between method/type/height to the family selection
                'if an "Unanswered" descriptor shows up, the family selection is filtered to show nothing
                'the unanswered descriptor is accepted by default in modes where the family / method / type selection
                'is optional
                If Not qPanelGlassFamily.CurrentAnswer Is Nothing Then
                    ' The family answer is matched against attr1, even though the variable is
                    ' named FilterMethod. Unlike the other three clauses, a hidden family question
                    ' still filters by its answer, and an Unanswered family adds no clause.
                    If qPanelGlassFamily.CurrentAnswerBackendName.ToUpper <> "UNANSWERED" Then
                        FilterMethod = " and attr1 = '" & qPanelGlassFamily.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
                End If

                If Not qPanelGlassMethod.CurrentAnswer Is Nothing Then
                    ' The method answer goes to attr2, in a variable named FilterFamily; a hidden
                    ' method question matches rows stored with 'N/A'.
                    If Not qPanelGlassMethod.Visible Then
                        FilterFamily = " and attr2 = 'N/A'"
                    Else
                        FilterFamily = " and attr2 = '" & qPanelGlassMethod.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If

                End If

                ' The type answer goes to attr3, with the same hidden-means-'N/A' rule, and a type
                ' with no current answer adds no clause.
                If Not qPanelGlassType.CurrentAnswer Is Nothing Then
                    If Not qPanelGlassType.Visible Then
                        FilterType = " and attr3 = 'N/A'"
                    Else
                        FilterType = " and attr3 = '" & qPanelGlassType.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
                End If

                ' The chosen glass size is matched against attrValue, so the energy rows depend on
                ' the size answer left by the size filter.
                If Not qPanelGlassSize.CurrentAnswer Is Nothing Then
                    If Not qPanelGlassSize.Visible Then
                        FilterSize = " and attrValue = 'N/A'"
                    Else
                        FilterSize = " and attrValue = '" & qPanelGlassSize.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
                End If
              
                ' With a family answered, a hidden method and a visible size, the query reads
                ' SELECT DISTINCT fldDesc from Attributes where groupid = 545 and attr1 =
                ' '<family>' and attr2 = 'N/A' and attrValue = '<size>'.
                SQL = "SELECT DISTINCT fldDesc from Attributes where groupid = " & LookupGroupID.ToString & _
                      FilterMethod & FilterFamily & FilterType & FilterSize

                Dim datTemp As System.Data.DataTable = Nothing
                FillAttributeDataset(SQL, datTemp)

                '10/2/2008 Replaced GetVisibleAnswers
                Dim listAnswers As AnswerList = qPanelGlassEnergy.GetVisibleAnswers()
                Dim i As Integer = 0

                ' listAnswers was taken from GetVisibleAnswers before this hide, so only answers
                ' visible on entry can be re-shown and repeated calls can only shrink the visible
                ' list.
                qPanelGlassEnergy.HideAllAnswers()
                qPanelGlassEnergy.Answers.SetVisible(True, "Unanswered")

                If Not datTemp Is Nothing Then
                    For Each r As System.Data.DataRow In datTemp.Rows
                        If Not r Is Nothing Then
                            If r(0).ToString <> "N/A" Then
                                For i = 0 To listAnswers.Count - 1
                                    If listAnswers(i).BackendName.ToUpper = r(0).ToString.ToUpper Then
                                        qPanelGlassEnergy.Answers.SetVisible(True, r(0).ToString)
                                    End If
                                Next i
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub


    '*********************************************************************************
    'Name:  PanelToSizeFilterGlassSTDGlassEnergyV2
    'Type:  Private Sub
    'Parameters:
    '           sourceWindow as Window
    '               The window for which the filtering is taking place
    '           IsSidelite as Boolean
    '               True if the window is a sidelite
    '               False if the window is not a sidelite
    '
    'Description: Filters the Energy Glass Options based on the STD Glass Strength
    '
    'ASSUMPTIONS: Setting the QuestionGroup and Question properties once the window has been obtained is valid
    'Created:  8/18/08
    '*********************************************************************************
    Private Sub PanelToSizeFilterGlassSTDGlassEnergyV2(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        ' Narrows the energetic glass answers to attrValue entries of group 559 rows that match
        ' the lookup code (attr1), the strength (attr2) and the chosen glass size (attr3); if any
        ' of the three questions is missing, nothing changes.
        Dim qPanelGlassSize As Question = Nothing
        Dim qPanelGlassEnergy As Question = Nothing
        Dim qPanelGlassStrength As Question = Nothing

        qPanelGlassSize = Nothing

        Dim strGroup As String = ""
        Dim strQuestionSize As String = ""
        Dim strQuestionEnergyGlass As String = ""
        Dim strQuestionStrength As String = ""
        Dim LookupGroupID As Integer = 559

        If IsSidelite Then
            strGroup = qgSIDELITEPANEL
            strQuestionSize = qSIDELITEGLASSSIZE
            strQuestionEnergyGlass = "Sidelite Energetic Glass"
            strQuestionStrength = qSIDELITEGLASS_STRENGTH
        Else
            strGroup = qgDOORPANEL
            strQuestionSize = qDOORPANELGLASSSIZE
            strQuestionEnergyGlass = "Energetic Glass"
            strQuestionStrength = qDOORPANELGLASS_STRENGTH
        End If

        qPanelGlassStrength = GetQuestion(sourceWindow, strGroup, strQuestionStrength)
        qPanelGlassSize = GetQuestion(sourceWindow, strGroup, strQuestionSize)
        qPanelGlassEnergy = GetQuestion(sourceWindow, strGroup, strQuestionEnergyGlass)

        If Not qPanelGlassSize Is Nothing And Not qPanelGlassStrength Is Nothing And Not qPanelGlassEnergy Is Nothing Then
            Dim SQL As String
            Dim FilterDoorStrength As String = ""
            Dim FilterDoorSize As String = ""
            Dim FilterEnergyGlass As String = ""

            ' Same lookup code and attr1 column as the size filter, so an energy option only
            ' appears for codes that also have size rows.
            FilterDoorSize = " and attr1 = '" & Replace(PanelToSizeFilterGlassSTD_GenerateLookupCode(sourceWindow, IsSidelite), "'", "''") & "'"
            'if we are in direct set sidelite mode, there is no strength question
            'so we should not check for the presence of strength as a filter attribute
            If Not qPanelGlassStrength.CurrentAnswer Is Nothing Then
                If Not qPanelGlassStrength.Visible Then
                    FilterDoorStrength = " and attr2 = 'N/A'"
                Else
                    FilterDoorStrength = " and attr2 = '" & qPanelGlassStrength.CurrentAnswerBackendName.Replace("'", "''") & "'"
                End If
            End If

            ' Despite its name, FilterEnergyGlass filters attr3 by the glass size answer; attr3 is
            ' the column the size filter returns as sizes, which keeps the two filters aligned.
            If Not qPanelGlassSize.CurrentAnswer Is Nothing Then
                If Not qPanelGlassSize.Visible Then
                    FilterEnergyGlass = " and attr3 = 'N/A'"
                Else
                    FilterEnergyGlass = " and attr3 = '" & qPanelGlassSize.CurrentAnswerBackendName.Replace("'", "''") & "'"
                End If
            End If

            ' Internal options drop the strength and size clauses but keep the lookup code clause,
            ' unlike the size filter, which drops the code clause too.
            If IsInternalOptionsEnabled(sourceWindow) Then
                FilterEnergyGlass = ""
                FilterDoorStrength = ""
                FilterEnergyGlass = ""
            End If

            SQL = "SELECT DISTINCT attrValue from Attributes where groupid = " & LookupGroupID.ToString & _
                  FilterDoorSize & FilterDoorStrength & FilterEnergyGlass

            Dim datTemp As System.Data.DataTable = Nothing
            FillAttributeDataset(SQL, datTemp)

            '10/2/2008 Replaced GetVisibleAnswers
            Dim listAnswers As AnswerList = qPanelGlassEnergy.Answers
            Dim i As Integer = 0

            ' The full answer list is used, so energy answers hidden before can reappear whenever
            ' the query returns them, apart from 'N/A' rows.
            qPanelGlassEnergy.HideAllAnswers()
            qPanelGlassEnergy.Answers.SetVisible(True, "Unanswered")

            If Not datTemp Is Nothing Then
                For Each r As System.Data.DataRow In datTemp.Rows
                    If Not r Is Nothing Then
                        If r(0).ToString <> "N/A" Then
                            For i = 0 To listAnswers.Count - 1
                                If listAnswers(i).BackendName.ToUpper = r(0).ToString.ToUpper Then
                                    qPanelGlassEnergy.Answers.SetVisible(True, r(0).ToString)
                                End If
                            Next i
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True for the DS_SDL product type. For SDLT it returns True when the direct set
    ''' sidelite options answer neither contains STEEL nor equals UNANSWERED, ignoring case. It
    ''' returns False in every other case, including a missing question or no current answer.
    ''' </summary>
    Private Function PanelToSizeFilter_isDirectSet(ByVal ow As Window, ByVal isSidelite As Boolean) As Boolean

        Dim bReturn As Boolean = False

        'this is a hack to make this function return true if it is a direct set sidelite unit

        If ow.ProductType = ProductTypes.DS_SDL Then bReturn = True
        ' The question is fetched for every window but only read when the product type is SDLT.
        Dim qDirectSet As Question = GetQuestion(ow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS)

        If ow.ProductType = ProductTypes.SDLT Then
            If Not qDirectSet Is Nothing Then
                If Not qDirectSet.CurrentAnswer Is Nothing Then
                    ' The empty Then branches leave bReturn unchanged, so steel and unanswered
                    ' choices fall through to whatever the DS_SDL check set.
                    If qDirectSet.CurrentAnswerBackendName.ToUpper.Contains("STEEL") Then
                    Else
                        If qDirectSet.CurrentAnswerBackendName.ToUpper = "UNANSWERED" Then
                        Else
                            bReturn = True
                        End If
                    End If
                End If
            End If
        End If

        Return bReturn
    End Function

    '*********************************************************************************
    'Name:  PanelToSizeFilterGlassSTDGlassStrength
    'Type:  Private Sub
    'Parameters:
    '           sourceWindow as Window
    '               The window being filtered
    '           IsSidelite as Boolean
    '               True if the window is a sidelite
    '               False if the window is not a sidelite
    '
    'Description: Filters Glass Strength
    '
    'ASSUMPTIONS:
    'Created:  8/18/2008
    'Modified:    fix to PC00035145
    '*********************************************************************************
    Private Sub PanelToSizeFilterGlassSTDGlassStrength(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        ' Fixed visibility rules with no lookup: Unanswered and Tempered are always shown,
        ' Laminated only with internal options, and Annealed or Non-Tempered only when allow ends
        ' True; any other strength answer stays hidden.
        Dim qPanelGlassStrength As Question = Nothing

        If IsSidelite Then
            qPanelGlassStrength = GetQuestion(sourceWindow, qgSIDELITEPANEL, qSIDELITEGLASS_STRENGTH)
        Else
            qPanelGlassStrength = GetQuestion(sourceWindow, qgDOORPANEL, qDOORPANELGLASS_STRENGTH)
        End If

        If Not qPanelGlassStrength Is Nothing Then
            qPanelGlassStrength.HideAllAnswers()
            qPanelGlassStrength.Answers.SetVisible(True, "Unanswered")
            Dim allow As Boolean = False
            Dim i As Integer

            Dim sDirectSet As String = GetAnswerBackendName(sourceWindow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).ToUpper()

            ' All three branches set allow to False, so the DS_SDL check below is the only thing
            ' that makes Annealed and Non-Tempered visible here.
            If sDirectSet = "Steel Sidelite".ToUpper() Then
                allow = False
            ElseIf sDirectSet = "UNANSWERED" Then
                allow = False
            Else
                allow = False
            End If

            If sourceWindow.ProductType = ProductTypes.DS_SDL Then allow = True

            For i = 0 To qPanelGlassStrength.Answers.Count - 1
                ' Backend names are uppercased and compared with uppercased literals, so matching
                ' ignores case, while SetVisible receives the answer's own backend name.
                Select Case qPanelGlassStrength.Answers(i).BackendName.ToUpper()
                    Case "Annealed".ToUpper(), _
                         "Non-Tempered".ToUpper()
                        If allow Then qPanelGlassStrength.Answers.SetVisible(True, qPanelGlassStrength.Answers(i).BackendName)
                    Case "Tempered".ToUpper()
                        qPanelGlassStrength.Answers.SetVisible(True, qPanelGlassStrength.Answers(i).BackendName)
                    Case "Laminated".ToUpper()
                        If IsInternalOptionsEnabled(sourceWindow) Then
                            qPanelGlassStrength.Answers.SetVisible(True, qPanelGlassStrength.Answers(i).BackendName)
                        End If
                End Select
            Next i

        End If
    End Sub

    '*********************************************************************************
    'Name:  PanelToSizeFilterGlassSTDGlassStrengthV2
    'Type:  Private Sub
    'Parameters:
    '           sourceWindow as Window
    '               The window being filtered
    '           IsSidelite as Boolean
    '               True if the window is a sidelite
    '               False if the window is not a sidelite
    '
    'Description: Filters Glass Strength
    '
    'ASSUMPTIONS:
    'Created: 8/18/08
    '*********************************************************************************
    Private Sub PanelToSizeFilterGlassSTDGlassStrengthV2(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        ' Works in two modes. When allow is True, fixed rules decide by strength name. Otherwise
        ' the strengths come from group 559 attr2 values for the panel's lookup code, so only
        ' strengths with size rows for that code are offered.
        Dim qPanelGlassStrength As Question = Nothing

        If IsSidelite Then
            qPanelGlassStrength = GetQuestion(sourceWindow, qgSIDELITEPANEL, qSIDELITEGLASS_STRENGTH)
        Else
            qPanelGlassStrength = GetQuestion(sourceWindow, qgDOORPANEL, qDOORPANELGLASS_STRENGTH)
        End If

        Dim LookupGroupID As Integer = 559

        If Not qPanelGlassStrength Is Nothing Then
            Dim i As Integer
            Dim allow As Boolean
            qPanelGlassStrength.HideAllAnswers()
            qPanelGlassStrength.Answers.SetVisible(True, "Unanswered")

            allow = False
            Dim sDirectSet As String = GetAnswerBackendName(sourceWindow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).ToUpper()

            ' allow starts True for any direct set answer other than steel sidelite or unanswered.
            ' Series 20 then turns it off and DS_SDL turns it back on, so a series 20 DS_SDL
            ' window still gets the fixed rules.
            If sDirectSet = "Steel Sidelite".ToUpper() Then
                allow = False
            ElseIf sDirectSet = "UNANSWERED" Then
                allow = False
            Else
                allow = True
            End If

            If sourceWindow.SeriesID = 20 Then
                allow = False
            End If

            If sourceWindow.ProductType = ProductTypes.DS_SDL Then allow = True

            If allow Then
                For i = 0 To qPanelGlassStrength.Answers.Count - 1
                    Select Case qPanelGlassStrength.Answers(i).BackendName.ToUpper()
                        Case "Annealed".ToUpper(), _
                             "Non-Tempered".ToUpper()
                            ' In the fixed mode Annealed and Non-Tempered are shown for DS_SDL,
                            ' otherwise only with internal options; Tempered is always shown and
                            ' Laminated only with internal options.
                            If sourceWindow.ProductType = ProductTypes.DS_SDL Then
                                qPanelGlassStrength.Answers.SetVisible(True, qPanelGlassStrength.Answers(i).BackendName)
                            Else
                                If IsInternalOptionsEnabled(sourceWindow) Then qPanelGlassStrength.Answers.SetVisible(True, qPanelGlassStrength.Answers(i).BackendName)
                            End If
                        Case "Tempered".ToUpper()
                            qPanelGlassStrength.Answers.SetVisible(True, qPanelGlassStrength.Answers(i).BackendName)
                        Case "Laminated".ToUpper()
                            If IsInternalOptionsEnabled(sourceWindow) Then
                                qPanelGlassStrength.Answers.SetVisible(True, qPanelGlassStrength.Answers(i).BackendName)
                            End If
                    End Select
                Next i
            Else
                ' Uses the same lookup code that the size and energy V2 filters match against
                ' attr1, and reads attr2, the column those filters match against the strength
                ' answer.
                Dim SQLGlassSize As String = PanelToSizeFilterGlassSTD_GenerateLookupCode(sourceWindow, IsSidelite)
                Dim SQL As String

                SQL = "SELECT DISTINCT attr2 from Attributes where groupid = " & LookupGroupID.ToString & _
                            " and attr1 = '" & Replace(SQLGlassSize, "'", "''") & "'"
                Dim datTemp As System.Data.DataTable = Nothing
                FillAttributeDataset(SQL, datTemp)

                '10/2/2008 Replaced GetVisibleAnswers
                Dim listAnswers As AnswerList = qPanelGlassStrength.Answers

                qPanelGlassStrength.HideAllAnswers()
                qPanelGlassStrength.Answers.SetVisible(True, "Unanswered")

                If Not datTemp Is Nothing Then
                    For Each r As System.Data.DataRow In datTemp.Rows
                        If Not r Is Nothing Then
                            ' 'N/A' rows are skipped and the rest are matched ignoring case
                            ' against the full answer list, so strengths hidden earlier can
                            ' reappear.
                            If r(0).ToString <> "N/A" Then
                                For i = 0 To listAnswers.Count - 1
                                    If listAnswers(i).BackendName.ToUpper = r(0).ToString.ToUpper Then
                                        qPanelGlassStrength.Answers.SetVisible(True, r(0).ToString)
                                    End If
                                Next i
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    '*********************************************************************************
    'Name:  PanelToSizeFilterSlabsEconomy
    'Type:  Private Sub
    'Parameters:
    '           SourceWindow as Window
    '               The window for which the filtering is taking place
    '           IsSidelite as Boolean
    '               True if the window is a sidelite
    '               False if the window is not a sidelite
    '
    'Description: Filters the Slabs options in the Economy Doors
    '
    'ASSUMPTIONS:
    'Created: 4/1/2006
    'Modified:  6/26/2007
    '*********************************************************************************
    Private Sub PanelToSizeFilterSlabsEconomy(ByVal SourceWindow As Window, ByVal IsSidelite As Boolean)
        ' For economy doors and the ON or QC commodity stock programs, keeps only steel slab
        ' answers containing 6-PANEL; when the slab call width is 30, they must also contain
        ' NARROW. For other windows nothing changes.
        Dim strGroup As String = ""
        Dim strQuestionSteelSlab As String = ""
        Dim qPanelSteelSlab As Question = Nothing

        If IsSidelite Then
            strGroup = qgSIDELITEPANEL : strQuestionSteelSlab = qSIDELITESTEELSLAB
        Else
            strGroup = qgDOORPANEL : strQuestionSteelSlab = qDOORPANELSTEELSLAB
        End If

        Dim bIsOn As Boolean = False
        If isEconomyDoor(SourceWindow) Then
            bIsOn = True
        ElseIf isCommodityStockProgram(SourceWindow, "ON") Then
            bIsOn = True
        ElseIf isCommodityStockProgram(SourceWindow, "QC") Then
            bIsOn = True
        End If

        'only do any of this if it is an economy door.
        If bIsOn = True Then
            Dim bSupportNarrowStileOption As Boolean = False
            ' Call width 30 is the only case that switches to narrow stile slabs.
            If IsSlabCallWidth(SourceWindow, "30") Then bSupportNarrowStileOption = True

            qPanelSteelSlab = GetQuestion(SourceWindow, strGroup, strQuestionSteelSlab)

            If Not qPanelSteelSlab Is Nothing Then

                Dim i As Integer
                '10/2/2008 Replaced GetVisibleAnswers
                Dim listAnswers As AnswerList = qPanelSteelSlab.GetVisibleAnswers()
                ' listAnswers was read from GetVisibleAnswers before this hide, so slabs hidden by
                ' earlier filters stay hidden and repeated calls never widen the list.
                qPanelSteelSlab.HideAllAnswers()
                qPanelSteelSlab.Answers.SetVisible(True, "Unanswered")

                For i = 0 To listAnswers.Count - 1
                    ' A slab named like 6-Panel Narrow Stile stays visible at call width 30, a
                    ' plain 6-Panel slab only at other widths, and any slab without 6-PANEL is
                    ' never shown.
                    If listAnswers(i).BackendName.ToUpper.Contains("6-PANEL") Then
                        If bSupportNarrowStileOption Then
                            If listAnswers(i).BackendName.ToUpper.Contains("NARROW") Then
                                qPanelSteelSlab.Answers.SetVisible(True, listAnswers(i).BackendName)
                            End If
                        Else
                            qPanelSteelSlab.Answers.SetVisible(True, listAnswers(i).BackendName)
                        End If
                    End If
                Next i
            End If
        End If
    End Sub

    '*********************************************************************************
    'Name:  Unit_FiberGlassManufacturer_Filter
    'Type:  Private Sub
    'Parameters:
    '           ow as Window
    '               The window being filtered
    '
    'Description: Filtering of the Unit Level Manufacturer Question
    '
    'ASSUMPTIONS:
    'Created:  4/16/2008
    'Modified:  4/18/2008
    '*********************************************************************************
    Private Sub Unit_FiberGlassManufacturer_Filter(ByVal ow As Window)
        ' For fiberglass slabs, keeps visible on the unit manufacturer question only answers that
        ' were visible on entry and appear as fldDesc in group 446 rows, limited to the door size
        ' when one is known; for other slabs the question is untouched.
        Dim strDoorSize As String
        '10/2/2008 Replaced ArrayList
        Dim alListCurrentAnswers As AnswerList
        Dim i As Integer
        Dim datTemp As System.Data.DataTable
        Dim sSQL As String

        'this function is to synch the Unit Fiberglass Manufacturer, Door Panel Fiberglass Slab Manufacturer, and Sidelite Panel Fiberglass Slab Manufacturer
        'with the unit level Fiberglas Door Texture.  This new script is going to be designed modularly in case this event should change in the future.
        'it currently needs to fire on the filter event of the unit level fiberglass door texture

        If IsFiberglassSlab(ow) Then
            sSQL = "Select Distinct fldDesc from attributes where groupid = 446 "
            'GetDoorSize is being used to properly build the SQL statement for how the service will be calculated

            strDoorSize = GetDoorSize(ow, False)
            ' An empty door size adds no attr2 clause, so every manufacturer in group 446
            ' qualifies.
            If strDoorSize <> "" Then sSQL = sSQL & " and attr2 = '" & Replace(strDoorSize, "'", "''") & "'"

            Dim qManufacturer As Question = Nothing
            qManufacturer = GetQuestion(ow, qgUNITTYPE, qUNITTYPE__FIBERGLASS_MANUFACTURER)
            ' The visible answers are captured before HideAllAnswers, so a manufacturer hidden
            ' before this call cannot come back.
            alListCurrentAnswers = qManufacturer.GetVisibleAnswers()
            datTemp = Nothing
            FillAttributeDataset(sSQL, datTemp)
            qManufacturer.HideAllAnswers()
            qManufacturer.Answers.SetVisible(True, "Unanswered")

            If Not datTemp Is Nothing Then
                For Each r As System.Data.DataRow In datTemp.Rows
                    If Not r Is Nothing Then
                        For i = 0 To alListCurrentAnswers.Count - 1
                            ' Unlike the glass filters there is no 'N/A' check, so any returned
                            ' fldDesc that matches an answer ignoring case is shown.
                            If alListCurrentAnswers(i).BackendName.ToUpper = r(0).ToString.ToUpper Then
                                qManufacturer.Answers.SetVisible(True, r(0).ToString)
                            End If
                        Next i
                    End If
                Next
            End If
        End If
    End Sub

    '*********************************************************************************
    'Name:  Unit_Mastergrain_Texture_Filter
    'Type:  Private Sub
    'Parameters:
    '           ow as Window
    '               The window being filtered
    'Description: No description provided
    'ASSUMPTIONS:
    'Created:  Unknown
    'Modified: C908505
    '*********************************************************************************
    Private Sub Unit_Mastergrain_Texture_Filter(ByVal ow As Window)
        ' Runs only for fiberglass slabs with an answered manufacturer. It shows the unit texture
        ' answers listed as attr3 in group 446 for that manufacturer (fldDesc) and door size, then
        ' syncs the texture across the window set. For sidelite or transom configurations it then
        ' runs the sidelite type filtering with the texture and manufacturer.
        Dim strDoorSize As String
        Dim i As Integer
        Dim qMastergrainTexture As Question
        Dim qFiberglassManufacturer As String
        Dim datTemp As System.Data.DataTable
        Dim strSQL As String
        '10/2/2008 Replaced CurrentAnswerValue and ArrayList
        Dim alListCurrentAnswers As AnswerList

        'This function is to control the Unit Mastergrain Texture Question
        If IsFiberglassSlab(ow) Then
            qFiberglassManufacturer = GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE__FIBERGLASS_MANUFACTURER)
            If qFiberglassManufacturer.ToUpper <> "UNANSWERED" Then
                ' The manufacturer is uppercased before it goes into the fldDesc literal, and its
                ' quotes are doubled.
                strSQL = "Select Distinct attr3 from attributes where groupid = 446" & _
                        " and fldDesc = '" & qFiberglassManufacturer.ToUpper.Replace("'", "''") & "' "

                'GetDoorSize is being used to properly build the SQL statement for how the service will be calculated
                strDoorSize = GetDoorSize(ow, False)

                ' The door size is taken from the parent window set's main panel when GetMainPanel
                ' finds one, otherwise from ow; the value computed just above is replaced in every
                ' branch.
                If ow.ParentWindowset IsNot Nothing Then
                    Dim sourceWindow As WeltaRia.Window = GetMainPanel(ow.ParentWindowset)
                    If sourceWindow IsNot Nothing Then
                        strDoorSize = GetDoorSize(sourceWindow, False)
                    Else
                        strDoorSize = GetDoorSize(ow, False)
                    End If
                Else
                    strDoorSize = GetDoorSize(ow, False)
                End If

                ' An empty door size adds no attr2 clause, so textures of the manufacturer for any
                ' size qualify.
                If strDoorSize <> "" Then
                    strSQL = strSQL & " and attr2 = '" & Replace(strDoorSize, "'", "''") & "'"
                End If

                qMastergrainTexture = Nothing
                qMastergrainTexture = GetQuestion(ow, qgUNITTYPE, qUNITFIBERGLASSTEXTURE)
                ' The full answer list is used here, so a texture hidden by an earlier pass can
                ' reappear if the query returns it.
                alListCurrentAnswers = qMastergrainTexture.Answers
                datTemp = Nothing
                FillAttributeDataset(strSQL, datTemp)
                qMastergrainTexture.HideAllAnswers()
                qMastergrainTexture.Answers.SetVisible(True, "Unanswered")

                'this hides all answers except the answer
                If Not datTemp Is Nothing Then
                    For Each r As System.Data.DataRow In datTemp.Rows
                        If Not r Is Nothing Then
                            For i = 0 To alListCurrentAnswers.Count - 1
                                If alListCurrentAnswers(i).BackendName.ToUpper = r(0).ToString.ToUpper Then
                                    qMastergrainTexture.Answers.SetVisible(True, r(0).ToString)
                                End If
                            Next i
                        End If
                    Next
                End If

                If qMastergrainTexture.GetVisibleAnswers.Count = 0 Then
                End If

                ' Runs after the texture answers are filtered and only when a manufacturer is
                ' answered, so the sync sees the narrowed texture question.
                SyncWindowSetQuestion(ow.ParentWindowset, qgUNITTYPE, qUNITFIBERGLASSTEXTURE, ow)
                ' Only the with-sidelite and with-transom configurations continue to
                ' UnitSideliteTypeFiltering; a texture with no current answer is passed as an
                ' empty string, while the manufacturer is passed as read, not uppercased.
                If ow.ProductConfiguration = ProductConfigurations.PDP_CONFIG_WITH_SIDELITE Or ow.ProductConfiguration = ProductConfigurations.PDP_CONFIG_WITH_TRANSOM Then
                    If Not qMastergrainTexture Is Nothing Then
                        If Not qMastergrainTexture.CurrentAnswer Is Nothing Then
                            UnitSideliteTypeFiltering(ow, qMastergrainTexture.CurrentAnswerBackendName, qFiberglassManufacturer)
                        Else
                            UnitSideliteTypeFiltering(ow, "", qFiberglassManufacturer)
                        End If
                    Else
                        UnitSideliteTypeFiltering(ow, "", qFiberglassManufacturer)
                    End If
                End If
            End If 'fiberglass manufacturer question has been answered
        End If 'this unit has a fiberglass door
    End Sub
End Class
