' Filters which answers are shown on door panel, sidelite and transom questions of a Window, and
' offers small helpers those filters read. Glass quantity is filtered against a lookup table by
' door size, slab style, material and glass size. When the table has no match, the choice falls
' back to a computed glass layout. Transom glass families are filtered by product context and by
' area ranges in a table. Glass names are filtered by supplier and window shape, and custom slab
' answers by negative call dimensions. Each filter reads the Window's question groups, sets answer
' Visible flags in place, and reads attribute rows through FillAttributeDataset.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports System.Drawing
Imports System.Globalization

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Sets which glass quantity answers are visible for the door panel, or for the sidelite when
    ''' IsSidelite is True. Allowed quantities come first from attribute rows matching door size,
    ''' slab style, material and glass size. With no rows, flush slabs get multiples of a computed
    ''' column count and other slabs get 1. Answers are then shown or hidden against that list.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassQuantity(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        Dim doFilter As Boolean = True
        Dim doorSize As String
        Dim isFiberglass As Boolean
        Dim quantityQuestion As Question
        Dim groupName, customHeightName, customWidthName, quantityName, sizeName, glassSize, slabStyle, slabQuestionName, slabManufacturer, slabMaterial As String
        Dim answerItem As Answer
        Dim quantities As Collection
        Dim sql As String
        Dim attributeTable As DataTable
        Dim slabStyleName As String
        Dim row As DataRow
        Dim quantity As Integer
        Dim glassLayout As Point
        Dim glassHeight, glassWidth, slabHeight, slabWidth As Single
        Dim quantityAnswer As Answer
        Dim quantityAllowed As Boolean
        Dim allowedQuantity As Double

        ' These product types leave every quantity answer as it is, because doFilter stays False
        ' and nothing below runs.
        Select Case sourceWindow.ProductType
            Case ProductTypes.ClassicCombination, ProductTypes.SlabOnly, ProductTypes.PatioDoor, ProductTypes.StandardSGP
                doFilter = False
        End Select

        If doFilter Then
            groupName = ""
            slabQuestionName = ""
            sizeName = ""
            quantityName = ""
            customWidthName = ""
            customHeightName = ""
            slabMaterial = ""
            doorSize = ""
            isFiberglass = False
            ' The slab material decides both the material key used in the query and which slab
            ' question supplies the slab style.
            isFiberglass = IsFiberglassSlab(sourceWindow)
            If isFiberglass Then
                slabMaterial = "FIBERGLASS"
                If IsSidelite Then
                    slabQuestionName = qSIDELITEFIBERGLASSSLAB
                Else
                    slabQuestionName = qDOORPANELFIBERGLASSSLAB
                End If
            Else
                slabMaterial = "STEEL"
                If IsSidelite Then
                    slabQuestionName = qSIDELITESTEELSLAB
                Else
                    slabQuestionName = qDOORPANELSTEELSLAB
                End If
            End If

            ' Sidelite and door panel use parallel question sets, so only the names differ from
            ' here on and the logic below is shared.
            If IsSidelite Then
                groupName = qgSIDELITEPANEL
                sizeName = qSIDELITEGLASSSIZE
                quantityName = qSIDELITEGLASSQUANTITY
                customWidthName = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_WIDTH
                customHeightName = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_HEIGHT
            Else
                groupName = qgDOORPANEL
                sizeName = qDOORPANELGLASSSIZE
                quantityName = qDOORPANELGLASSQUANTITY
                customWidthName = qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH
                customHeightName = qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT
            End If

            slabManufacturer = PanelToSizeFilterGetSlabManuf(sourceWindow, IsSidelite)
            glassSize = CSSharedFunctions.GetAnswerBackendName(sourceWindow, groupName, sizeName)
            slabStyle = CSSharedFunctions.GetAnswerBackendName(sourceWindow, groupName, slabQuestionName)
            quantityQuestion = CSSharedFunctions.GetQuestion(sourceWindow, groupName, quantityName)

            ' With internal options enabled, every quantity answer is made visible and no table
            ' lookup is done.
            If IsInternalOptionsEnabled(sourceWindow) Then
                If quantityQuestion IsNot Nothing Then
                    For Each answerItem In quantityQuestion.Answers
                        quantityQuestion.Answers.SetVisible(True, answerItem.BackendName)
                    Next
                End If
            Else
                ' The door size string becomes the first key of the lookup and must match the
                ' table's stored value exactly.
                doorSize = GetDoorSize_NewLogic(sourceWindow, True)
                slabStyleName = ""
                ' If this lookup throws, slabStyleName stays empty, the FLUSH test below fails,
                ' and the fallback allows only quantity 1.
                Try
                    slabStyleName = CSSharedFunctions.GetAnswerBackendName(sourceWindow, groupName, slabQuestionName)
                Catch ex As Exception
                End Try

                ' Single quotes in each value are doubled so they stay inside the SQL string
                ' literals; the first column of each matching row is read as a quantity.
                sql = "select flddesc from attributes where groupid = 567 and attr1 = '" & doorSize.Replace("'", "''") & "' and attr2 = '" & slabStyle.Replace("'", "''") & "' and attr3 = '" & slabMaterial.Replace("'", "''") & "' and attrvalue = '" & glassSize.Replace("'", "''") & "'"
                quantities = New Collection
                attributeTable = Nothing
                FillAttributeDataset(sql, attributeTable)
                If attributeTable IsNot Nothing Then
                    For Each row In attributeTable.Rows
                        If row IsNot Nothing Then
                            ' Val reads the leading number of the text, so a value that does not
                            ' start with a number adds 0 to the allowed list.
                            quantities.Add(Val(row(0).ToString()))
                        End If
                    Next
                End If

                ' Used only when the table gave nothing. For flush slabs the layout comes from the
                ' custom glass size and the slab call size; other styles get 1.
                If quantities.Count = 0 Then
                    If slabStyleName.ToUpper().Contains("FLUSH") Then
                        glassWidth = CSSharedFunctions.GetAnswerFloatValue(sourceWindow, groupName, customWidthName)
                        glassHeight = CSSharedFunctions.GetAnswerFloatValue(sourceWindow, groupName, customHeightName)
                        slabHeight = CSng(Val(GetDoorSize_NewLogic_GetStrCallHeight(sourceWindow)))
                        slabWidth = CSng(Val(GetDoorSize_NewLogic_GetStrCallWidth(sourceWindow)))
                        glassLayout = PanelToSizeFilterGlassQuantity_ByslabSize_Aprox(slabWidth, slabHeight, glassWidth, glassHeight)
                        ' Adds 0 and then each multiple of the column count up to columns times
                        ' rows. For example, a layout of 2 by 3 runs 0 To 6 Step 2 and adds 0, 2,
                        ' 4 and 6, while the default 1 by 1 adds 0 and 1.
                        For quantity = 0 To glassLayout.X * glassLayout.Y Step glassLayout.X
                            quantities.Add(quantity)
                        Next
                    Else
                        quantities.Add(1)
                    End If
                End If

                ' A null quantity question is skipped; otherwise each answer is checked against
                ' the allowed list.
                If quantities.Count > 0 AndAlso quantityQuestion IsNot Nothing Then
                    For Each quantityAnswer In quantityQuestion.Answers
                        ' The Unanswered choice is always kept visible so the question can be
                        ' cleared.
                        If quantityAnswer.BackendName.ToUpper() = "UNANSWERED" Then
                            quantityQuestion.Answers.SetVisible(True, quantityAnswer.BackendName)
                        Else
                            quantityAllowed = False
                            For Each allowedQuantity In quantities
                                ' Exact equality between the answer's float value and each allowed
                                ' number, so 2 matches 2.0 but a stored 2.5 never matches 2.
                                If quantityAnswer.FloatValue = allowedQuantity Then
                                    quantityAllowed = True
                                End If
                            Next
                            If quantityAllowed Then
                                quantityQuestion.Answers.SetVisible(True, quantityAnswer.BackendName)
                            Else
                                quantityQuestion.Answers.SetVisible(False, quantityAnswer.BackendName)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Estimates how many glass lites fit on a slab and returns columns in X and rows in Y. The
    ''' result is (1, 1) when any size is zero or negative. Columns are limited to 1 or 2; rows are
    ''' at least 1 with no upper limit.
    ''' </summary>
    Private Function PanelToSizeFilterGlassQuantity_ByslabSize_Aprox(ByVal slabWidth As Single, ByVal SlabHeight As Single, ByVal GlassWidth As Single, ByVal GlassHeight As Single) As Point
        Dim glassLayout As Point = New Point(1, 1)

        If GlassWidth > 0 And GlassHeight > 0 And SlabHeight > 0 And slabWidth > 0 Then
            Dim columnsFit, rowsFit As Single
            Dim rowCount As Integer
            Dim columnCount As Integer = 1
            rowCount = 1
            ' Fixed amounts are taken off the slab before fitting: 10 from the height and 6 from
            ' the width.
            Dim usableHeight As Single = SlabHeight - 10
            Dim usableWidth As Single = slabWidth - 6

            ' Each column takes the glass width plus 2. For example, slab width 36 and glass width
            ' 14 give 30 / 16 = 1.875.
            columnsFit = usableWidth / (GlassWidth + 2)
            ' A fractional part above 0.75 rounds to the nearest whole number, so 1.875 becomes 2;
            ' otherwise the value is truncated, so 1.6 becomes 1.
            If columnsFit Mod 1 > 0.75 Then
                columnCount = CInt(Math.Round(columnsFit, 0, MidpointRounding.ToEven))
            Else
                columnCount = CInt(columnsFit - columnsFit Mod 1)
            End If
            ' Columns are held between 1 and 2, so a slab too narrow for one lite still counts one
            ' column and a wide slab never exceeds two.
            If columnCount = 0 Then
                columnCount = 1
            End If
            If columnCount > 2 Then
                columnCount = 2
            End If

            ' Each row takes the glass height plus 5. For example, slab height 80 and glass height
            ' 22 give 70 / 27 ≈ 2.59, which truncates to 2 rows.
            rowsFit = usableHeight / (GlassHeight + 2 + 3)
            ' Unlike the column check, a fractional part of exactly 0.75 also rounds here.
            If rowsFit Mod 1 >= 0.75 Then
                rowCount = CInt(Math.Round(rowsFit, 0, MidpointRounding.ToEven))
            Else
                rowCount = CInt(rowsFit - rowsFit Mod 1)
            End If
            If rowCount = 0 Then
                rowCount = 1
            End If

            glassLayout = New Point(columnCount, rowCount)
        End If

        Return glassLayout
    End Function

    ''' <summary>
    ''' Returns True only when the unit type group and its operation/venting question exist and the
    ''' current answer's backend name is exactly "Transom", with case counted.
    ''' </summary>
    Private Function IsTransom(ByVal oWindow As Window) As Boolean
        Dim result As Boolean = False

        If oWindow.QuestionGroups(qgUNITTYPE) IsNot Nothing AndAlso oWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__OPERATION_VENTING) IsNot Nothing AndAlso oWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__OPERATION_VENTING).CurrentAnswerBackendName = "Transom" Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Decides whether the rating option applies from the glass family chosen on the sidelite or
    ''' door panel. Listed non-glass families, Unanswered and a missing answer or question give
    ''' False. The two standard families give False only when GenerateStandardCodeForEnergyStar2
    ''' returns an empty code. Any other family, or a missing panel group, leaves the result True.
    ''' </summary>
    Private Function IsEnergyStarRatingAvailable(ByVal ow As Window) As Boolean
        Dim isSidelite As Boolean
        Dim panelGroup As QuestionGroup
        Dim isAvailable As Boolean = True

        isSidelite = False
        ' For these product type IDs the sidelite panel group and its glass family question are
        ' checked instead of the door panel.
        If ow.ProductTypeID = 1 Or ow.ProductTypeID = 27 Or ow.ProductTypeID = 29 Or ow.ProductTypeID = 34 Or ow.ProductTypeID = 39 Then
            panelGroup = ow.QuestionGroups(qgSIDELITEPANEL)
            isSidelite = True
        Else
            panelGroup = ow.QuestionGroups(qgDOORPANEL)
        End If

        If panelGroup IsNot Nothing Then
            If Not isSidelite Then
                If panelGroup.Questions(qDOORPANELGLASSFAMILY) IsNot Nothing Then
                    If panelGroup.Questions(qDOORPANELGLASSFAMILY).CurrentAnswer IsNot Nothing Then
                        ' Only the two standard families call the code generator; a family not
                        ' named in any Case keeps isAvailable True.
                        Select Case panelGroup.Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName
                            Case "Standard Quick Ship"
                                If GenerateStandardCodeForEnergyStar2(ow, isSidelite) = "" Then
                                    isAvailable = False
                                End If
                            Case "Standard Complete Line"
                                If GenerateStandardCodeForEnergyStar2(ow, isSidelite) = "" Then
                                    isAvailable = False
                                End If
                            Case "Bore No Glass"
                                isAvailable = False
                            Case "Cut Out - No Glass, With Glass Moulding"
                                isAvailable = False
                            Case "Unanswered"
                                isAvailable = False
                        End Select
                    Else
                        isAvailable = False
                    End If
                Else
                    isAvailable = False
                End If
            Else
                ' Same rules as the door panel branch, applied to the sidelite glass family
                ' question.
                If panelGroup.Questions(qSIDELITEGLASSFAMILY) IsNot Nothing Then
                    If panelGroup.Questions(qSIDELITEGLASSFAMILY).CurrentAnswer IsNot Nothing Then
                        Select Case panelGroup.Questions(qSIDELITEGLASSFAMILY).CurrentAnswer.BackendName
                            Case "Standard Quick Ship"
                                If GenerateStandardCodeForEnergyStar2(ow, isSidelite) = "" Then
                                    isAvailable = False
                                End If
                            Case "Standard Complete Line"
                                If GenerateStandardCodeForEnergyStar2(ow, isSidelite) = "" Then
                                    isAvailable = False
                                End If
                            Case "Bore No Glass"
                                isAvailable = False
                            Case "Cut Out - No Glass, With Glass Moulding"
                                isAvailable = False
                            Case "Unanswered"
                                isAvailable = False
                        End Select
                    Else
                        isAvailable = False
                    End If
                Else
                    isAvailable = False
                End If
            End If
        End If

        Return isAvailable
    End Function

    ''' <summary>
    ''' Shows only the glass names that the attribute table lists for the chosen supplier family
    ''' and, for shaped units, for that shape. Then it asks the question to check its current answer
    ''' again.
    ''' </summary>
    Private Sub CustomTransomGlassNameFiltering(ByRef oWindow As Window)
        Dim supplier, glassQuestionName, shapeFilter As String
        Dim answerIndex, nameIndex As Integer
        Dim glassNames As Collection
        Dim sql As String
        Dim attributeTable As DataTable
        Dim row As DataRow
        Dim found As Boolean

        If oWindow.QuestionGroups(qgDOORPANEL) IsNot Nothing AndAlso oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY) IsNot Nothing Then
            glassQuestionName = ""
            supplier = ""

            ' The family answer picks both the supplier's glass question and the supplier key for
            ' the query. A family not listed leaves glassQuestionName empty, and the rest of the
            ' method is skipped.
            Select Case oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName
                Case "Novatech Complete Line Glass"
                    glassQuestionName = qDOORPANELGLASSNOVATECH
                    supplier = "Novatech"
                Case "Specialty Complete Line Glass"
                    glassQuestionName = qDOORPANELGLASSSPECIALTY
                    supplier = "Specialty"
                Case "Verre Complete Line Select"
                    glassQuestionName = qDOORPANELGLASSVERRESELECT
                    supplier = "VerreSelect"
                Case "Vitre-Art Complete Line Glass"
                    glassQuestionName = qDOORPANELGLASSVITREART
                    supplier = "Vitreart"
                Case "ODL Complete Line Glass"
                    glassQuestionName = qDOORPANELGLASSODL
                    supplier = "ODL"
                Case "Trimlite Complete Line Glass"
                    glassQuestionName = qDOORPANELGLASSTRIMLITE
                    supplier = "Trimlite"
            End Select

            ' Shaped windows add a LIKE pattern on attrvalue holding the shape code. Other shapes
            ' use no shape filter, so every row for the supplier applies.
            shapeFilter = " and attrvalue like '%"
            Select Case oWindow.Shape
                Case WindowTypes.Ellipse
                    shapeFilter &= "EL%'"
                Case WindowTypes.HalfMoon
                    shapeFilter &= "HM%'"
                Case WindowTypes.Arch, WindowTypes.ExtendedArch
                    shapeFilter &= "AR%'"
                Case Else
                    shapeFilter = ""
            End Select

            If glassQuestionName <> "" AndAlso oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName) IsNot Nothing Then
                ' Only the first selected column, attr2, is used as the glass name; the rows are
                ' sorted by it.
                sql = "select attr2,attr3 from attributes where groupid = 480 and attr1 = '" & supplier & "' " & shapeFilter & " order by attr2"
                attributeTable = Nothing
                FillAttributeDataset(sql, attributeTable)
                glassNames = New Collection
                If attributeTable IsNot Nothing Then
                    For Each row In attributeTable.Rows
                        If row IsNot Nothing Then
                            glassNames.Add(row(0).ToString())
                        End If
                    Next
                    attributeTable.Dispose()
                End If

                ' Answers are indexed from 0 while the VB Collection of names is indexed from 1.
                For answerIndex = 0 To oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers.Count - 1
                    If oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers(answerIndex).BackendName <> "Unanswered" Then
                        found = False
                        ' Names match without regard to case. A matched name is removed, so a
                        ' second answer with the same backend name needs a second table row to
                        ' stay visible.
                        For nameIndex = 1 To glassNames.Count
                            If oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers(answerIndex).BackendName.ToUpper() = glassNames(nameIndex).ToString().ToUpper() Then
                                found = True
                                If Not oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers(answerIndex).Visible Then
                                    oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers(answerIndex).Visible = True
                                End If
                                glassNames.Remove(nameIndex)
                                ' Moving the index past the count ends the loop after the removal.
                                ' The loop's end value was fixed when the loop began, and the next
                                ' increment takes the index beyond it, so it never reads a shifted
                                ' or missing item.
                                nameIndex = glassNames.Count + 1
                            End If
                        Next
                        If Not found Then
                            If oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers(answerIndex).Visible Then
                                oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers(answerIndex).Visible = False
                            End If
                        End If
                    Else
                        ' The Unanswered choice is always made visible.
                        If Not oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers(answerIndex).Visible Then
                            oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).Answers(answerIndex).Visible = True
                        End If
                    End If
                Next

                ' Runs after every visibility change, so the current answer is checked against the
                ' new visible set.
                oWindow.QuestionGroups(qgDOORPANEL).Questions(glassQuestionName).ValidateCurrentAnswer()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the Cut Slab and Custom Made Slab answers of the made-to-order question when the call
    ''' width or height is below -1. The rules depend on which of the two is, on the fire rating and
    ''' on two fixed size pairs. It only ever hides answers and never shows them again.
    ''' </summary>
    Private Sub PanelToSizeFiltering_CustomSlabMadeToOrder(ByVal sourcewindow As Window, ByVal issidelite As Boolean)
        Dim doFilter As Boolean = True
        Dim customFlags As String
        Dim questionName, groupName As String
        Dim allowCustomSlab, allowCutSlab As Boolean
        Dim operation As String
        Dim answerIndex As Integer

        Select Case sourcewindow.ProductType
            Case ProductTypes.ClassicCombination, ProductTypes.PatioDoor, ProductTypes.StandardSGP
                doFilter = False
        End Select

        customFlags = ""
        If doFilter Then
            ' A call width below -1 adds "W" and a call height below -1 adds "H"; with neither
            ' flag no filtering is done.
            If sourcewindow.Dimensions("Call Width").CurrentAnswer.FloatValue < -1 Then
                customFlags &= "W"
            End If
            If sourcewindow.Dimensions("Call Height").CurrentAnswer.FloatValue < -1 Then
                customFlags &= "H"
            End If
            If customFlags = "" Then
                doFilter = False
            End If
        End If

        groupName = ""
        questionName = ""
        ' These question names are literal strings, unlike the constants used for the group names.
        If issidelite Then
            groupName = qgSIDELITEPANEL
            questionName = "Sidelite Custom Slab Made To Order"
        Else
            groupName = qgDOORPANEL
            questionName = "Custom Slab Made To Order"
        End If

        If doFilter Then
            operation = CSSharedFunctions.GetAnswerBackendName(sourcewindow, qgUNITTYPE, "Configuration Operation / Venting").ToUpper()
            allowCutSlab = True
            allowCustomSlab = True

            ' Whenever the width flag is set, the outcome is cut slab not allowed and custom slab
            ' allowed.
            If customFlags.Contains("W") Then
                If sourcewindow.ProductType = ProductTypes.FixedSidelite And operation.Contains("FIXED") Then
                Else
                    allowCutSlab = False
                End If
                allowCutSlab = False
                allowCustomSlab = True
            End If

            ' Applies only when the height alone is flagged ("H", not "WH"). Fire-rated slabs
            ' allow only custom. Otherwise custom is refused except for call width 43.375 with
            ' call height -97 or -98, where only custom is allowed. For example, width 36 with
            ' height -80 hides Custom Made Slab and keeps Cut Slab.
            If customFlags = "H" Then
                If IsFireRatedSlab(sourcewindow) Then
                    allowCustomSlab = True
                    allowCutSlab = False
                Else
                    allowCustomSlab = False
                    If sourcewindow.Dimensions("Call Width").CurrentAnswer.FloatValue = 43.375 Then
                        If sourcewindow.Dimensions("Call Height").CurrentAnswer.FloatValue = -97 Then
                            allowCustomSlab = True
                            allowCutSlab = False
                        End If
                        If sourcewindow.Dimensions("Call Height").CurrentAnswer.FloatValue = -98 Then
                            allowCustomSlab = True
                            allowCutSlab = False
                        End If
                    End If
                End If
            End If

            ' Nothing is changed unless the question exists and is currently visible.
            If sourcewindow.QuestionGroups(groupName).Questions(questionName) IsNot Nothing AndAlso sourcewindow.QuestionGroups(groupName).Questions(questionName).Visible Then
                For answerIndex = 0 To sourcewindow.QuestionGroups(groupName).Questions(questionName).Answers.Count - 1
                    Select Case sourcewindow.QuestionGroups(groupName).Questions(questionName).Answers(answerIndex).BackendName
                        Case "Cut Slab"
                            ' Visible is set only when the answer is visible and not allowed, so
                            ' this loop can hide an answer but never reveal one.
                            If sourcewindow.QuestionGroups(groupName).Questions(questionName).Answers(answerIndex).Visible And Not allowCutSlab Then
                                sourcewindow.QuestionGroups(groupName).Questions(questionName).Answers(answerIndex).Visible = allowCutSlab
                            End If
                        Case "Custom Made Slab"
                            If sourcewindow.QuestionGroups(groupName).Questions(questionName).Answers(answerIndex).Visible And Not allowCustomSlab Then
                                sourcewindow.QuestionGroups(groupName).Questions(questionName).Answers(answerIndex).Visible = allowCustomSlab
                            End If
                    End Select
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' For custom transoms the glass size question is hidden as a whole rather than filtered.
    ''' </summary>
    Private Sub CustomTransomGlassSizeFilter(ByRef oWindow As Window)
        If oWindow.QuestionGroups(qgDOORPANEL) IsNot Nothing AndAlso oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
            Me.HideQuestion(oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE))
        End If
    End Sub

    ''' <summary>
    ''' Returns the upper-cased backend name of the door panel glass strength answer. It returns an
    ''' empty string when the group, question or answer is missing or when the answer is Unanswered.
    ''' </summary>
    Private Function GetTransomGlassStrength(ByVal oW As Window) As String
        Dim glassStrength As String = ""

        If oW.QuestionGroups(qgDOORPANEL) IsNot Nothing AndAlso oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASS_STRENGTH) IsNot Nothing AndAlso oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASS_STRENGTH).CurrentAnswer IsNot Nothing Then
            If oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASS_STRENGTH).CurrentAnswerBackendName.ToUpper() = "UNANSWERED" Then
                glassStrength = ""
            Else
                glassStrength = oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASS_STRENGTH).CurrentAnswerBackendName.ToUpper()
            End If
        End If

        Return glassStrength
    End Function

    ''' <summary>
    ''' Sets which door panel glass family answers are visible for a transom. Unanswered, Standard
    ''' Complete Line and No Glass are always kept. Supplier families are added from table rows
    ''' whose area range holds the unit's area, unless commodity or slider rules hide suppliers. Any
    ''' exception hides every family answer.
    ''' </summary>
    Private Sub CustomTransomGlassSupplierFiltering(ByRef oWindow As Window)
        Dim areaSqFt As Single = 0
        Dim glassStrength As String
        Dim hideSuppliers, isSliderDoor As Boolean
        Dim sql, sqlFilter As String
        Dim glassFamilies As Collection
        Dim attributeTable As DataTable
        Dim row As DataRow
        Dim answerIndex, familyIndex As Integer
        Dim found As Boolean

        Try
            ' The area is divided by 144 before it is compared with the table ranges; for example,
            ' 2880 becomes 20. A zero or negative area leaves every answer as it was.
            areaSqFt = CSng(GetWindowArea(oWindow))
            If areaSqFt > 0 Then
                areaSqFt /= 144
                glassStrength = GetTransomGlassStrength(oWindow)
                sqlFilter = ""
                sql = "select attr1,attr2,attr3, attrValue from attributes where groupid = 475 and flddesc = 'TRANSOM'" & sqlFilter

                ' These three families are allowed in every case, so the visible list is never
                ' empty.
                glassFamilies = New Collection
                glassFamilies.Add("Unanswered")
                glassFamilies.Add("Standard Complete Line")
                glassFamilies.Add("No Glass")

                hideSuppliers = False
                isSliderDoor = False
                ' If the slider check throws, the unit is treated as not a slider.
                Try
                    isSliderDoor = CSSharedFunctions.IsThisASliderDoor(CType(oWindow.ParentCommon, VSACommon))
                Catch ex As Exception
                End Try

                ' A commodity door hides supplier families unless internal options are on. A
                ' non-commodity door hides them when its window set holds a commodity door; an
                ' exception in that check leaves them shown.
                If isCommodityDoor(oWindow) Then
                    If IsInternalOptionsEnabled(oWindow) Then
                        hideSuppliers = False
                    Else
                        hideSuppliers = True
                    End If
                Else
                    Try
                        If WindowSetContainsACommodityDoor(CType(oWindow.ParentCommon, VSACommon)) Then
                            hideSuppliers = True
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If isSliderDoor Then
                    hideSuppliers = True
                End If

                If Not hideSuppliers Then
                    attributeTable = Nothing
                    FillAttributeDataset(sql, attributeTable)
                    If attributeTable IsNot Nothing Then
                        For Each row In attributeTable.Rows
                            ' A row counts when its attr2 is at most the area and its attr3 is at
                            ' least the area, both ends included; for example, range 5 to 25
                            ' includes area 20. The values are parsed with the invariant culture,
                            ' and text that does not parse throws and reaches the outer catch.
                            If row IsNot Nothing AndAlso Single.Parse(row(1).ToString(), NumberStyles.Any, CultureInfo.InvariantCulture) <= areaSqFt And Single.Parse(row(2).ToString(), NumberStyles.Any, CultureInfo.InvariantCulture) >= areaSqFt Then
                                ' The supplier is upper-cased and its spaces removed before
                                ' matching, and each supplier key maps to its family's answer
                                ' name. A supplier with several matching rows adds its family more
                                ' than once, which is harmless for the lookup below.
                                Select Case row(0).ToString().ToUpper().Replace(" ", "")
                                    Case "NOVATECH"
                                        glassFamilies.Add("Novatech Complete Line Glass")
                                    Case "VERRESELECT"
                                        glassFamilies.Add("Verre Complete Line Select")
                                    Case "TRIMLITE"
                                        glassFamilies.Add("Trimlite Complete Line Glass")
                                    Case "VITREART"
                                        glassFamilies.Add("Vitre-Art Complete Line Glass")
                                    Case "ODL"
                                        glassFamilies.Add("ODL Complete Line Glass")
                                End Select
                            End If
                        Next
                        attributeTable.Dispose()
                    End If
                End If

                If glassFamilies.Count > 0 Then
                    If oWindow.QuestionGroups(qgDOORPANEL) IsNot Nothing Then
                        If oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY) IsNot Nothing Then
                            For answerIndex = 0 To oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).Answers.Count - 1
                                found = False
                                For familyIndex = 1 To glassFamilies.Count
                                    ' Family names must match the answer's backend name exactly,
                                    ' case included.
                                    If oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).Answers(answerIndex).BackendName = glassFamilies(familyIndex).ToString() Then
                                        found = True
                                        familyIndex = glassFamilies.Count + 1
                                    End If
                                Next
                                If found Then
                                    If Not oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).Answers(answerIndex).Visible Then
                                        oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).Answers(answerIndex).Visible = True
                                    End If
                                Else
                                    ' Answers not in the list are hidden, including any that were
                                    ' visible before.
                                    oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).Answers(answerIndex).Visible = False
                                End If
                            Next
                        End If
                    End If
                Else
                    HideAllAnswersByQuestion(oWindow, qgDOORPANEL, qDOORPANELGLASSFAMILY)
                End If
            End If
        Catch ex As Exception
            ' Any exception, such as a bad number in the table, hides every glass family answer.
            HideAllAnswersByQuestion(oWindow, qgDOORPANEL, qDOORPANELGLASSFAMILY)
        End Try
    End Sub

End Class
