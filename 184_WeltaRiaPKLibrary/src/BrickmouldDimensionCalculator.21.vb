' Narrows which slab and slab-texture answers a door panel or sidelite window offers. It builds
' SQL queries against the attributes table and shows only the answers whose backend names come
' back in the results. PanelToSizeFilterSlabs reads the glass size, slab and texture questions and
' builds a query from door size, glass size, unit type, texture manufacturer and, for steel
' sidelites, a code from PanelToSizeFilterSteelMappingCode. A negative Call Width switches to a
' panel-fit check against group 575 rows, the same check HasAnySidelitePanelAvailable uses.
' PanelToSizeFilterFiberglassSlabTextures then filters the texture question by the chosen slab.
' Both filters hide all answers first, so each call replaces the earlier filter.
Imports ZALDETIA.Data
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports System.Collections.Generic
Imports System.Data
Imports ZALDETIA.PKLibrary.Structures
Imports ZALDETIA.PKLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Filters the slab question of one window. IsSidelite picks the sidelite question group and
    ''' questions over the door panel ones. Answers stay visible only if the built query returns
    ''' them, they match the question's answer list, and they pass the fixed exclusions below. If no
    ''' slab question is found, visibility is left as it was.
    ''' </summary>
    Private Sub PanelToSizeFilterSlabs(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        ' Every question lookup below uses this group name, so the door and sidelite paths share
        ' one code path.
        Dim qGrpString As String = ""
        If IsSidelite = True Then
            qGrpString = qgSIDELITEPANEL
        Else
            qGrpString = qgDOORPANEL
        End If

        Dim GlassSizeQuestion As Question = Nothing
        Dim FiberGlassSlabQuestion As Question = Nothing
        Dim DoorSize As String = GetDoorSize(sourceWindow, False)
        Dim FiberGlassSlabTextureQuestion As Question = Nothing
        ' Cleared when no texture manufacturer can be found. While it is False, the
        ' internal-options block at the end will not add the flush answer back.
        Dim CanAddCommodityDoorStockSize As Boolean = True
        ' Set for two particular manufacturers, or when the door texture question exists but has
        ' no answer. A True value also keeps the flush answer from being added back.
        Dim AddSlabWithGlassSize As Boolean = False
        Dim IsCallWidthNegative As Boolean = False

        ' Becomes True only when Call Width is negative and both panel dimensions are positive. It
        ' gates the PanelInfoHash check in the answer loop.
        Dim HasPanelFits As Boolean = False

        Dim UnitType As String = CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgUNITTYPE, qCOMMODITY)

        ' One unit-type backend name is rewritten to "Special Order" before it is used as attr3 in
        ' the group 590 subqueries. The rewrite makes that unit type match the same rows as
        ' "Special Order".
        Select Case UnitType
            Case "PROMO PLUS"
                UnitType = "Special Order"
        End Select

        ' When the slab is not fiberglass, the steel slab question is stored in
        ' FiberGlassSlabQuestion, so that variable holds whichever slab question applies.
        If IsSidelite Then
            If sourceWindow.QuestionGroups(qGrpString).Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                GlassSizeQuestion = sourceWindow.QuestionGroups(qGrpString).Questions(qSIDELITEGLASSSIZE)
            End If
            If IsFiberglassSlab(sourceWindow) Then
                If sourceWindow.QuestionGroups(qGrpString).Questions(qSIDELITEFIBERGLASSSLAB) IsNot Nothing Then
                    FiberGlassSlabQuestion = sourceWindow.QuestionGroups(qGrpString).Questions(qSIDELITEFIBERGLASSSLAB)
                End If
                ' The texture question comes from the unit type group, not from the panel group
                ' chosen above.
                If sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE) IsNot Nothing Then
                    FiberGlassSlabTextureQuestion = sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE)
                End If
            Else
                If sourceWindow.QuestionGroups(qGrpString).Questions(qSIDELITESTEELSLAB) IsNot Nothing Then
                    FiberGlassSlabQuestion = sourceWindow.QuestionGroups(qGrpString).Questions(qSIDELITESTEELSLAB)
                End If
            End If

        Else
            If sourceWindow.QuestionGroups(qGrpString).Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                GlassSizeQuestion = sourceWindow.QuestionGroups(qGrpString).Questions(qDOORPANELGLASSSIZE)
            End If
            If IsFiberglassSlab(sourceWindow) Then
                If sourceWindow.QuestionGroups(qGrpString).Questions(qDOORPANELFIBERGLASSSLAB) IsNot Nothing Then
                    FiberGlassSlabQuestion = sourceWindow.QuestionGroups(qGrpString).Questions(qDOORPANELFIBERGLASSSLAB)
                End If
                If sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE) IsNot Nothing Then
                    FiberGlassSlabTextureQuestion = sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE)
                End If
            Else
                If sourceWindow.QuestionGroups(qGrpString).Questions(qDOORPANELSTEELSLAB) IsNot Nothing Then
                    FiberGlassSlabQuestion = sourceWindow.QuestionGroups(qGrpString).Questions(qDOORPANELSTEELSLAB)
                End If
            End If

        End If

        ' A negative Call Width value acts as a switch. It turns on panel-fit filtering and
        ' changes the query shape for steel slabs below.
        If sourceWindow.Dimensions("Call Width") IsNot Nothing Then
            If sourceWindow.Dimensions("Call Width").Value < 0 Then
                IsCallWidthNegative = True
            End If
        End If


        Dim SlabString As String

        ' Maps a slab style name (attr1) to its compressed slab info (attr2). It is filled only in
        ' the negative Call Width case.
        Dim PanelInfoHash As New Dictionary(Of String, String)

        If IsCallWidthNegative = True Then

            Dim PanelHeight As Single = 0.0
            Dim PanelWidth As Single = 0.0

            ' A missing panel dimension leaves the value at 0, which skips the fit check below
            ' instead of raising an error.
            Try
                PanelWidth = sourceWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value
            Catch ex As Exception

            End Try
            Try
                PanelHeight = sourceWindow.Dimensions(qDIMENSION__PANEL_HEIGHT).Value
            Catch ex As Exception

            End Try

            ' Both panel dimensions must be positive. Otherwise PanelInfoHash stays empty and
            ' HasPanelFits stays False.
            If PanelHeight > 0 And PanelWidth > 0 Then
                HasPanelFits = True
                Dim SlabStyleDT As DataTable = Nothing
                ' Reads style name, slab info and attr3 from group 575, leaving out rows whose
                ' attr3 is one fixed manufacturer value.
                Dim SlabStyleParameterGroupId As String = "select attr1, attr2, attr3 from attributes where groupid = 575 and not attr3 in ('MASONITE')"
                FillAttributeDataset(SlabStyleParameterGroupId, SlabStyleDT)
                If SlabStyleDT IsNot Nothing Then
                    For Each drSlabStyleRow As DataRow In SlabStyleDT.Rows
                        ' The first row for each style name wins, so later duplicates are ignored
                        ' and Add never meets an existing key.
                        If PanelInfoHash.ContainsKey(drSlabStyleRow(0).ToString) = False Then
                            ' The attr2 text is decompressed into slab info, and DoesSlabFit
                            ' decides whether that slab fits the panel width and height.
                            If DoesSlabFit(PanelWidth, PanelHeight, FromStringToDecompressedSlabInfo(drSlabStyleRow(1).ToString)) = True Then
                                ' Style names that begin with X, in either case, are never added.
                                If Left(drSlabStyleRow(0).ToString, 1).ToUpper <> "X" Then
                                    PanelInfoHash.Add(drSlabStyleRow(0).ToString, drSlabStyleRow(1).ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If

        If FiberGlassSlabQuestion IsNot Nothing Then
            Dim GlassSizeString As String = ""
            ' The glass size counts as unanswered when its question is missing, has no current
            ' answer, or has the backend name UNANSWERED in any case.
            Dim IsUnanswered As Boolean = True

            If GlassSizeQuestion IsNot Nothing Then
                If GlassSizeQuestion.CurrentAnswer IsNot Nothing Then
                    If GlassSizeQuestion.CurrentAnswerBackendName.ToUpper <> "UNANSWERED" Then
                        IsUnanswered = False
                    End If
                End If
            End If
            Dim GlassSizeAnswer As String = ""
            If IsUnanswered = True Then
                ' With no glass size chosen, "No Glass" is used as the glass size key in the group
                ' 26 lookup.
                GlassSizeAnswer = "No Glass"
            Else

                GlassSizeAnswer = GlassSizeQuestion.CurrentAnswerBackendName
            End If
            ' SlabString selects the group 26 values for the chosen glass size and later becomes
            ' an "in (...)" subquery. GlassSizeString is the main query: it starts from the group
            ' 25 values for the door size, and the filters below are appended to it.
            SlabString = "Select distinct attrvalue from attributes where groupid = 26 and attr2 = '" & EscapeSqlValue(GlassSizeAnswer) & "'"

            GlassSizeString = "Select distinct attrvalue from attributes where groupid = 25 and attr2 = '" & EscapeSqlValue(GetDoorSize(sourceWindow, False)) & "'"

            ' ExtendedWhereClauseString and LowerSteel are appended to the main query. Each stays
            ' empty when its branch does not set it.
            Dim ExtendedWhereClauseString As String = ""
            Dim LowerSteel As String = ""

            If IsSidelite = True Then
                If IsFiberglassSlab(sourceWindow) = True Then

                    ' Both the main query and the glass-size subquery are limited to one slab kind
                    ' in attr1.
                    GlassSizeString = GlassSizeString & " and attr1 = 'Fiberglass Sidelite Slab'"
                    SlabString = SlabString & " and attr1 = 'Fiberglass Sidelite Slab'"
                    If FiberGlassSlabTextureQuestion IsNot Nothing Then
                        If FiberGlassSlabTextureQuestion.CurrentAnswer IsNot Nothing Then

                            ' The manufacturer returned here decides the fldDesc filter for the
                            ' group 446 subquery.
                            Dim FGTextureManuf As String = PanelToSizeFilterGetSlabManuf(sourceWindow, IsSidelite)
                            Dim ManufWhereClause As String = ""
                            If FGTextureManuf <> "" Then
                                ManufWhereClause = " and fldDesc = '" & EscapeSqlValue(FGTextureManuf) & "' "
                            Else
                                ' With no manufacturer found, the flush answer is blocked. Outside
                                ' internal options a fixed manufacturer is used instead. It is
                                ' switched to another fixed one when the unit texture answer
                                ' contains a particular marker.
                                CanAddCommodityDoorStockSize = False
                                If IsInternalOptionsEnabled(sourceWindow) = False Then
                                    ManufWhereClause = " and fldDesc = 'MASONITE' "
                                    If CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgUNITTYPE, qUNITFIBERGLASSTEXTURE).ToUpper.Contains("CLIMATEC") = True Then
                                        ManufWhereClause = " and fldDesc = 'VERRE-SELECT' "
                                    End If
                                End If
                            End If
                            ' Keeps only main-query values that group 446 lists for this door size
                            ' and texture answer. The manufacturer clause is appended when it is
                            ' set. With internal options and no manufacturer, the clause is empty
                            ' and any manufacturer passes.
                            ExtendedWhereClauseString = " and attrvalue in (select distinct attr1 from attributes where groupid = 446 and attr2 = '" & EscapeSqlValue(GetDoorSize(sourceWindow, False)) & "'" & " and attr3 = '" & EscapeSqlValue(FiberGlassSlabTextureQuestion.CurrentAnswerBackendName) & "' " & ManufWhereClause & ")"

                            ' Either of these two manufacturers keeps the flush answer from being
                            ' added back later.
                            If FGTextureManuf = "MASTERGRAIN" Then
                                AddSlabWithGlassSize = True
                            ElseIf FGTextureManuf = "VERRE-SELECT" Then
                                AddSlabWithGlassSize = True
                            End If
                        End If
                    End If

                Else

                    ' Steel sidelite: keeps only values that group 590 lists for this door size
                    ' and unit type.
                    ExtendedWhereClauseString = " and attrvalue in (select distinct attr1 from attributes where groupid = 590 and attr2 = '" & EscapeSqlValue(GetDoorSize(sourceWindow, False)) & "'" & " and attr3 = '" & EscapeSqlValue(UnitType) & "' )"

                    ' With a negative Call Width, the main query is replaced with group 575 style
                    ' names (attr1). The group 590 filter then drops the door size and matches on
                    ' attr1 instead of attrvalue.
                    If IsCallWidthNegative = True Then

                        GlassSizeString = "Select distinct attr1 from attributes where groupid = 575 "

                        ExtendedWhereClauseString = " and attr1 in (select distinct attr1 from attributes where groupid = 590 and attr3 = '" & EscapeSqlValue(UnitType) & "' )"
                    Else

                        ' Positive Call Width keeps the group 25 query and limits both queries to
                        ' the steel sidelite slab kind.
                        GlassSizeString = GlassSizeString & " and attr1 = 'Steel Sidelite Slab'"
                        SlabString = SlabString & " and attr1 = 'Steel Sidelite Slab'"
                    End If

                    Dim MappingCode As String = ""
                    ' The code comes from the main panel's steel slab answer. It is empty when no
                    ' mapping applies.
                    MappingCode = PanelToSizeFilterSteelMappingCode(sourceWindow, IsSidelite)
                    ' With no code, LowerSteel removes every group 595 value except the two flush
                    ' names. With a code, it keeps only the group 595 values for that code. The
                    ' column it filters, attr1 or attrvalue, must match the main query shape
                    ' chosen above.
                    If MappingCode = "" Then

                        If IsCallWidthNegative = True Then
                            LowerSteel = " and not attr1 in (select distinct attrvalue from attributes where groupid = 595 and not attrvalue in ('Flush','Flush Sidelite 95in')) "
                        Else

                            LowerSteel = " and not attrvalue in (select distinct attrvalue from attributes where groupid = 595 and not attrvalue in ('Flush','Flush Sidelite 95in')) "

                        End If
                    Else

                        If IsCallWidthNegative = True Then
                            LowerSteel = " and attr1 in (select distinct attrvalue from attributes where groupid = 595 and attr1 = '" & MappingCode & "') "
                        Else

                            LowerSteel = " and attrvalue in (select distinct attrvalue from attributes where groupid = 595 and attr1 = '" & MappingCode & "') "
                        End If


                    End If

                End If
            Else

                ' Door panel: the fiberglass branch mirrors the sidelite one, minus the extra
                ' manufacturer switch on the unit texture marker.
                If IsFiberglassSlab(sourceWindow) Then
                    If FiberGlassSlabTextureQuestion IsNot Nothing Then
                        If FiberGlassSlabTextureQuestion.CurrentAnswer IsNot Nothing Then

                            Dim FGTextureManuf As String = PanelToSizeFilterGetSlabManuf(sourceWindow, IsSidelite)
                            Dim ManufWhereClause As String = ""
                            If FGTextureManuf <> "" Then
                                ManufWhereClause = " and fldDesc = '" & EscapeSqlValue(FGTextureManuf) & "' "
                            Else
                                CanAddCommodityDoorStockSize = False
                                If IsInternalOptionsEnabled(sourceWindow) = False Then
                                    ManufWhereClause = " and fldDesc = 'MASONITE' "
                                End If
                            End If
                            ExtendedWhereClauseString = " and attrvalue in (select distinct attr1 from attributes where groupid = 446 and attr2 = '" & EscapeSqlValue(GetDoorSize(sourceWindow, False)) & "'" & " and attr3 = '" & EscapeSqlValue(FiberGlassSlabTextureQuestion.CurrentAnswerBackendName) & "' " & ManufWhereClause & ")"

                            If FGTextureManuf = "MASTERGRAIN" Then
                                AddSlabWithGlassSize = True
                            ElseIf FGTextureManuf = "VERRE-SELECT" Then
                                AddSlabWithGlassSize = True
                            End If
                        Else


                            ' The texture question exists but has no answer, so no group 446
                            ' filter is added and the flush answer is blocked. If the texture
                            ' question is missing, none of these flags change.
                            CanAddCommodityDoorStockSize = False
                            AddSlabWithGlassSize = True
                        End If
                    End If
                    ' The slab kind filter is appended whether or not a texture was found.
                    GlassSizeString = GlassSizeString & " and attr1 = 'Fiberglass Door Slab'"
                    SlabString = SlabString & " and attr1 = 'Fiberglass Door Slab'"
                Else
                    ' Steel door: same query shapes as a steel sidelite, but no mapping code is
                    ' used, so LowerSteel stays empty.
                    ExtendedWhereClauseString = " and attrvalue in (select distinct attr1 from attributes where groupid = 590 and attr2 = '" & EscapeSqlValue(GetDoorSize(sourceWindow, False)) & "'" & " and attr3 = '" & EscapeSqlValue(UnitType) & "' )"

                    If IsCallWidthNegative = True Then

                        GlassSizeString = "Select distinct attr1 from attributes where groupid = 575 "

                        ExtendedWhereClauseString = " and attr1 in (select distinct attr1 from attributes where groupid = 590 and attr3 = '" & EscapeSqlValue(UnitType) & "' )"
                    Else

                        GlassSizeString = GlassSizeString & " and attr1 = 'Steel Door Slab'"
                        SlabString = SlabString & " and attr1 = 'Steel Door Slab'"
                    End If


                End If

            End If

            ' For a custom glass size, internal options drop the glass-size subquery and
            ' LowerSteel, leaving only the extended clause. Everyone else still gets the subquery.
            If GlassSizeAnswer.ToUpper.Contains("CUSTOM") Then
                If IsInternalOptionsEnabled(sourceWindow) = True Then

                    GlassSizeString = GlassSizeString & " " & ExtendedWhereClauseString
                Else
                    ' The subquery is matched on attr1 for the group 575 shape (negative Call
                    ' Width, steel) and on attrvalue otherwise. That column must be the one the
                    ' main query returns.
                    GlassSizeString = GlassSizeString & " and " & If(IsCallWidthNegative = True AndAlso IsFiberglassSlab(sourceWindow) = False, "attr1", "attrvalue") & " in (" & SlabString & ")" & ExtendedWhereClauseString & LowerSteel
                End If
            Else

                ' Example with a steel door, positive Call Width and a stock glass size. The main
                ' query becomes the group 25 values for that door size and the steel door slab
                ' kind. It keeps only attrvalue in the group 26 values for that glass size and
                ' kind, and then only values group 590 lists for the door size and unit type.
                If IsCallWidthNegative = True AndAlso IsFiberglassSlab(sourceWindow) = False Then

                    GlassSizeString = GlassSizeString & " and attr1 in (" & SlabString & ")" & ExtendedWhereClauseString & LowerSteel

                Else

                    GlassSizeString = GlassSizeString & " and attrvalue in (" & SlabString & ")" & ExtendedWhereClauseString & LowerSteel
                End If
            End If


            Dim AttributeDT As DataTable
            AttributeDT = Nothing
            FillAttributeDataset(GlassSizeString, AttributeDT)

            Dim GlassList As AnswerList
            ' With internal options, results are matched against every slab answer. Otherwise they
            ' are matched against the answers GetVisibleAnswers returns before the reset below.
            If IsInternalOptionsEnabled(sourceWindow) = True Then
                GlassList = FiberGlassSlabQuestion.Answers
            Else
                GlassList = FiberGlassSlabQuestion.GetVisibleAnswers
            End If


            Dim CallWidth As Single = 0.0
            Try
                If IsFiberglassSlab(sourceWindow) = False Then
                    If sourceWindow.Dimensions("Call Width").CurrentAnswer IsNot Nothing Then
                        If sourceWindow.Dimensions("Call Width").CurrentAnswer.FloatValue < 0 Then
                            If sourceWindow.Dimensions(qDIMENSION__PANEL_WIDTH) IsNot Nothing Then
                                CallWidth = sourceWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value
                            End If
                        End If

                    End If
                End If
            Catch ex As Exception

            End Try

            ' Resets the question so that only Unanswered and the matches found below end up
            ' visible.
            FiberGlassSlabQuestion.HideAllAnswers()

            FiberGlassSlabQuestion.Answers.SetVisible(True, "Unanswered")

            If AttributeDT IsNot Nothing Then
                ' Each result row is compared, ignoring case, with the backend name of each answer
                ' in GlassList.
                For Each AttributeDR As DataRow In AttributeDT.Rows
                    If AttributeDR IsNot Nothing Then
                        Dim i As Integer = 0
                        Dim SlabPass As Boolean = False

                        For i = 0 To GlassList.Count - 1
                            If GlassList.Item(i).BackendName.ToUpper = AttributeDR(0).ToString.ToUpper Then
                                SlabPass = True
                                If IsInternalOptionsEnabled(sourceWindow) = False Then
                                    ' Outside internal options, this answer is skipped, so it
                                    ' stays hidden after the reset.
                                    If GlassList.Item(i).BackendName = "Urbano" Then
                                        Continue For
                                    End If
                                End If

                                ' On a door panel, the 3-Panel XE slab stays hidden when the glass
                                ' size is 22 X 17 and the glass quantity is 3.
                                If FiberGlassSlabQuestion.BackendName.ToUpper.Contains("SIDELITE") = False AndAlso GlassSizeQuestion IsNot Nothing AndAlso CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgDOORPANEL, GlassSizeQuestion.BackendName) = "22 X 17" AndAlso CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgDOORPANEL, qDOORPANELGLASSQUANTITY) = "3" AndAlso GlassList.Item(i).BackendName = "3-Panel XE Slab" Then

                                    Continue For
                                End If

                                ' The same exclusion applies to sidelites, using the sidelite
                                ' glass size and quantity answers.
                                If FiberGlassSlabQuestion.BackendName.ToUpper.Contains("SIDELITE") = True AndAlso GlassSizeQuestion IsNot Nothing AndAlso CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgSIDELITEPANEL, GlassSizeQuestion.BackendName) = "22 X 17" AndAlso CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgSIDELITEPANEL, qSIDELITEGLASSQUANTITY) = "3" AndAlso GlassList.Item(i).BackendName = "3-Panel XE Slab" Then

                                    Continue For
                                End If

                                ' In panel-fit mode, a match is shown only if its style fits the
                                ' panel. This branch does not end the inner loop early.
                                If IsCallWidthNegative = True And HasPanelFits = True Then
                                    If PanelInfoHash.ContainsKey(AttributeDR(0).ToString) = True Then
                                        FiberGlassSlabQuestion.Answers.SetVisible(True, AttributeDR(0).ToString)
                                    End If
                                Else

                                    ' Setting i to GlassList.Count ends the inner loop after the
                                    ' first match. The Oso slab is shown only with internal
                                    ' options, and is otherwise hidden explicitly.
                                    Select Case GlassList.Item(i).BackendName
                                        Case "Oso Slab"
                                            If IsInternalOptionsEnabled(sourceWindow) = True Then
                                                FiberGlassSlabQuestion.Answers.SetVisible(True, AttributeDR(0).ToString)
                                                i = GlassList.Count
                                            Else
                                                FiberGlassSlabQuestion.Answers.SetVisible(False, AttributeDR(0).ToString)
                                                i = GlassList.Count
                                            End If
                                        Case Else

                                            FiberGlassSlabQuestion.Answers.SetVisible(True, AttributeDR(0).ToString)
                                            i = GlassList.Count
                                    End Select
                                End If


                            End If

                        Next
                    End If

                Next
            End If

            ' Internal options always offer two extra patterns. Each SetVisible runs in its own
            ' Try so that a missing answer does not stop the rest.
            If IsInternalOptionsEnabled(sourceWindow) = True Then

                Try
                    FiberGlassSlabQuestion.Answers.SetVisible(True, "Executive Panel")
                Catch ex As Exception

                End Try
                Try
                    FiberGlassSlabQuestion.Answers.SetVisible(True, "Dynastie Moulding Pattern")
                Catch ex As Exception

                End Try
                Try
                    If IsSidelite = True Then
                        ' Indexing a missing flush answer throws, and the Catch skips it. An
                        ' existing flush answer is added only when neither flag blocks it.
                        If FiberGlassSlabQuestion.Answers("Flush Sidelite").Visible = False Then
                            If AddSlabWithGlassSize = False And CanAddCommodityDoorStockSize = True Then
                                FiberGlassSlabQuestion.Answers.SetVisible(True, "Flush Sidelite")
                            End If
                        End If
                    Else
                        If FiberGlassSlabQuestion.Answers("Flush").Visible = False Then
                            If AddSlabWithGlassSize = False And CanAddCommodityDoorStockSize = True Then
                                FiberGlassSlabQuestion.Answers.SetVisible(True, "Flush")
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            ' This runs after the internal-options block, so a fire-rated slab hides the two extra
            ' patterns even with internal options on.
            If IsFireRatedSlab(sourceWindow) = True Then
                FiberGlassSlabQuestion.Answers.SetVisible(False, "Executive Panel")
                FiberGlassSlabQuestion.Answers.SetVisible(False, "Dynastie Moulding Pattern")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when Call Width is negative, both panel dimensions are positive, and no
    ''' group 575 style passes the same fit and name filter that PanelToSizeFilterSlabs uses. Any
    ''' other case returns True, including missing dimensions.
    ''' </summary>
    Private Function HasAnySidelitePanelAvailable(ByVal sourceWindow As Window) As Boolean

        Dim HasSidelitePanelFit As Boolean = True
        Dim IsCallWidthNegative As Boolean = False
        If sourceWindow.Dimensions("Call Width") IsNot Nothing Then
            If sourceWindow.Dimensions("Call Width").Value < 0 Then
                IsCallWidthNegative = True
            End If
        End If


        If IsCallWidthNegative = True Then
            Dim PanelHeight As Single = 0.0
            Dim PanelWidth As Single = 0.0

            Try
                PanelWidth = sourceWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value
            Catch ex As Exception

            End Try
            Try
                PanelHeight = sourceWindow.Dimensions(qDIMENSION__PANEL_HEIGHT).Value
            Catch ex As Exception

            End Try
            If PanelHeight > 0 And PanelWidth > 0 Then
                Dim PanelInfoHash As New Dictionary(Of String, String)
                Dim SlabStyleDT As DataTable = Nothing
                Dim SlabStyleParameterGroupId As String = "select attr1, attr2, attr3 from attributes where groupid = 575 and not attr3 in ('MASONITE')"
                FillAttributeDataset(SlabStyleParameterGroupId, SlabStyleDT)
                If SlabStyleDT IsNot Nothing Then
                    For Each drSlabStyleRow As DataRow In SlabStyleDT.Rows
                        If PanelInfoHash.ContainsKey(drSlabStyleRow(0).ToString) = False Then
                            If DoesSlabFit(PanelWidth, PanelHeight, FromStringToDecompressedSlabInfo(drSlabStyleRow(1).ToString)) = True Then
                                If Left(drSlabStyleRow(0).ToString, 1).ToUpper <> "X" Then
                                    PanelInfoHash.Add(drSlabStyleRow(0).ToString, drSlabStyleRow(1).ToString)
                                End If
                            End If
                        End If
                    Next
                End If
                ' An empty map means no slab style fits the panel.
                If PanelInfoHash.Count = 0 Then
                    HasSidelitePanelFit = False
                End If
            End If
        End If
        Return HasSidelitePanelFit
    End Function

    ''' <summary>
    ''' Gives a code for filtering steel sidelite slabs from the steel slab chosen on the main door
    ''' panel. A code is produced only for a sidelite that is not a Lambrequin and has a parent
    ''' windowset whose main panel can be found. Unmatched answers give an empty string. Example: a
    ''' main panel answer of "Victoria Slab", in any case, returns "79N900COL".
    ''' </summary>
    Private Function PanelToSizeFilterSteelMappingCode(ByVal ow As Window, ByVal issidelite As Boolean) As String
        Dim returnstring As String = ""
        If issidelite = True Then
            If ow.ProductType <> ProductTypes.Lambrequin Then
                If ow.ParentWindowset IsNot Nothing Then
                    Dim Main_Panel As Window = GetMainPanel(CType(ow.ParentWindowset, Windowset))
                    If Main_Panel IsNot Nothing Then
                        Dim UpperSteel As String = CSSharedFunctions.GetAnswerBackendName(Main_Panel, qgDOORPANEL, qDOORPANELSTEELSLAB).ToUpper
                        Select Case UpperSteel
                            ' Each case label is upper-cased so that it compares with the
                            ' upper-cased answer.
                            Case "2-Panel 36 XE Slab".ToUpper, "2-Panel 48 XE Slab".ToUpper
                                returnstring = "79XEN900"
                            Case "3-Panel XE Slab".ToUpper, "Victoria Slab".ToUpper, "Soho".ToUpper
                                returnstring = "79N900COL"
                            Case "2-Panel Camber Top".ToUpper

                                returnstring = "79N600EMBOSS"

                            Case "2-Panel Planked Camber Top".ToUpper
                                returnstring = "79N900COL"
                            Case "Vog Slab".ToUpper, "Tao".ToUpper, "Era".ToUpper, "Oso Slab".ToUpper, "5-Panel Linea".ToUpper
                                returnstring = "79N600EMBOSS"
                        End Select
                    End If
                End If
            End If
        End If

        Return returnstring
    End Function

    ''' <summary>
    ''' Limits the fiberglass slab texture question to the textures group 446 lists for the chosen
    ''' slab, door size and texture or manufacturer filter. Nothing changes unless the slab question
    ''' exists and is visible and the texture question exists.
    ''' </summary>
    Private Sub PanelToSizeFilterFiberglassSlabTextures(ByVal sourcewindow As Window, ByVal IsSidelite As Boolean)
        Dim FGSlab As Question
        Dim FGSlabTexture As Question
        Dim qGrpString As String = ""
        If IsSidelite = True Then
            qGrpString = qgSIDELITEPANEL
        Else
            qGrpString = qgDOORPANEL
        End If
        FGSlabTexture = Nothing
        FGSlab = Nothing

        Dim DoorSize As String = GetDoorSize(sourcewindow, False)
        If IsSidelite = True Then
            If sourcewindow.QuestionGroups(qGrpString).Questions(qSIDELITEFIBERGLASSSLAB) IsNot Nothing Then
                FGSlab = sourcewindow.QuestionGroups(qGrpString).Questions(qSIDELITEFIBERGLASSSLAB)
            End If
            If sourcewindow.QuestionGroups(qGrpString).Questions(qSIDELITEFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                FGSlabTexture = sourcewindow.QuestionGroups(qGrpString).Questions(qSIDELITEFIBERGLASSSLABTEXTURE)
            End If
        Else
            If sourcewindow.QuestionGroups(qGrpString).Questions(qDOORPANELFIBERGLASSSLAB) IsNot Nothing Then
                FGSlab = sourcewindow.QuestionGroups(qGrpString).Questions(qDOORPANELFIBERGLASSSLAB)
            End If
            If sourcewindow.QuestionGroups(qGrpString).Questions(qDOORPANELFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                FGSlabTexture = sourcewindow.QuestionGroups(qGrpString).Questions(qDOORPANELFIBERGLASSSLABTEXTURE)
            End If
        End If

        Dim SlabSizeString As String
        Dim WhereClauseString As String
        Dim WhereSlabMachWhere As String
        If FGSlab IsNot Nothing Then
            If FGSlab.Visible = True Then
                If FGSlabTexture IsNot Nothing Then
                    ' GlassList is read from GetVisibleAnswers before the reset below. Query
                    ' results are matched against this list.
                    Dim GlassList As AnswerList = FGSlabTexture.GetVisibleAnswers

                    FGSlabTexture.HideAllAnswers()
                    FGSlabTexture.Answers.SetVisible(True, "Unanswered")
                    ' The texture question is made visible whenever the slab question is visible,
                    ' even if no texture matches.
                    FGSlabTexture.Visible = True

                    Dim SlabWhereClause As String = ""

                    If FGSlab.CurrentAnswer IsNot Nothing Then
                        ' The check ignores spaces and case. An unanswered slab adds no attr1
                        ' filter, so textures for every slab are considered.
                        If FGSlab.CurrentAnswerBackendName.ToUpper.Replace(" ", "") <> "UNANSWERED" Then
                            SlabWhereClause = " and attr1 = '" & EscapeSqlValue(FGSlab.CurrentAnswerBackendName) & "' "

                        End If
                    End If

                    WhereSlabMachWhere = ""

                    ' Outside internal options, the texture is filtered by the unit-level texture
                    ' answer in attr3, but only when that question is visible and answered.
                    If IsInternalOptionsEnabled(sourcewindow) = False Then

                        If sourcewindow.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
                            If sourcewindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE) IsNot Nothing Then
                                If sourcewindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE).Visible = True Then
                                    If sourcewindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE).CurrentAnswer IsNot Nothing Then
                                        WhereSlabMachWhere = " and attr3 = '" & EscapeSqlValue(sourcewindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE).CurrentAnswer.BackendName) & "'"

                                    End If
                                End If
                            End If
                        End If

                    Else

                        ' With internal options, the panel's own texture question must be visible
                        ' and answered. The filter then comes from the manufacturer and texture
                        ' helpers instead of the unit-level answer.
                        Dim FGTextureQuestion As Question = Nothing

                        If IsSidelite = True Then
                            If sourcewindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                                If sourcewindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE).Visible = True Then
                                    If sourcewindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE).CurrentAnswer IsNot Nothing Then
                                        FGTextureQuestion = sourcewindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE)
                                    End If
                                End If
                            End If

                        Else


                            If sourcewindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                                If sourcewindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE).Visible = True Then
                                    If sourcewindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE).CurrentAnswer IsNot Nothing Then
                                        FGTextureQuestion = sourcewindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE)
                                    End If
                                End If
                            End If
                        End If


                        If FGTextureQuestion IsNot Nothing Then
                            If FGTextureQuestion.Visible = True Then
                                If FGTextureQuestion.CurrentAnswer IsNot Nothing Then

                                    WhereSlabMachWhere = ""

                                    Dim FGTextureManuf As String = PanelToSizeFilterGetSlabManuf(sourcewindow, IsSidelite)

                                    ' With no manufacturer, WhereSlabMachWhere stays empty. The
                                    ' texture text is added only alongside a manufacturer.
                                    If FGTextureManuf <> "" Then
                                        Dim FGTextureText As String = PanelToSizeFilterGetSlabTexture(sourcewindow, IsSidelite)


                                        WhereSlabMachWhere = " and fldDesc = '" & EscapeSqlValue(FGTextureManuf) & "' "

                                        If FGTextureText <> "" Then
                                            WhereSlabMachWhere = WhereSlabMachWhere & " and  attr3 = '" & EscapeSqlValue(FGTextureText) & "'"

                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If

                    WhereClauseString = ""
                    ' An empty door size omits the attr2 filter, so textures for every door size
                    ' match.
                    If GetDoorSize(sourcewindow, False) <> "" Then
                        WhereClauseString = " and attr2 = '" & EscapeSqlValue(GetDoorSize(sourcewindow, False)) & "'"

                    End If


                    ' Example: with a chosen slab and a door size, this selects the distinct group
                    ' 446 attr3 values where attr1 is that slab and attr2 is that size, plus the
                    ' texture clause.
                    SlabSizeString = "select distinct attr3 from attributes where groupid = 446 " & SlabWhereClause & WhereClauseString & WhereSlabMachWhere


                    Dim AttributeDT As DataTable
                    AttributeDT = Nothing
                    FillAttributeDataset(SlabSizeString, AttributeDT)

                    Dim TopOfGlassList As Integer

                    If AttributeDT IsNot Nothing Then
                        For Each DR As DataRow In AttributeDT.Rows
                            If DR IsNot Nothing Then
                                TopOfGlassList = 0
                                ' Setting the index to GlassList.Count ends the scan after the
                                ' first case-insensitive match for this row.
                                For TopOfGlassList = 0 To GlassList.Count - 1
                                    If GlassList.Item(TopOfGlassList).BackendName.ToUpper = DR(0).ToString.ToUpper Then
                                        FGSlabTexture.Answers.SetVisible(True, DR(0).ToString)
                                        TopOfGlassList = GlassList.Count
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Always returns the table id "597", whatever window is passed.
    ''' </summary>
    Private Function PanelToSizeFilterGetFilterTable(ByVal ow As Window) As String
        Dim ReturnString As String = ""
        ReturnString = "597"
        Return ReturnString
    End Function
    ''' <summary>
    ''' Always returns the table id "598".
    ''' </summary>
    Private Function PanelToSizeFilterGetPricingTable() As String
        Dim ReturnString As String = ""
        ReturnString = "598"
        Return ReturnString
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, for example a'b
    ''' becomes a''b. Nothing is returned as is.
    ''' </summary>
    Private Function EscapeSqlValue(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

End Class
