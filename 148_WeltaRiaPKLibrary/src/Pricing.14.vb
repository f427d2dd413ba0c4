' Prices a window's glass cover. It snaps the glass size to 2 mm steps and picks lookup categories
' from the glass strength, type and energy option. It then reads base, special, tempering, type
' and energy rates from the attributes table and adds moulding and shaped-glass surcharges. The
' rates and area are combined, scaled by aspect ratio and marked up into one rounded price. All
' lookups go through FillAttributeDataset, and the helper calls must run before the per-area rate
' is chosen.
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports WeltaRia.VSCommonTypes

Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

    'This constant will be used to refer to the door panel conceptually.


#Region " Get Cover Pricing "

    ''' <summary>
    ''' This function calculates the price of the glass cover based on the glass size, type, energy option,
    ''' strength, thickness and shape, and the moulding of the door or sidelite panel.
    ''' </summary>
    ''' <returns>This function returns the price of the cover.</returns>
    ''' <remarks></remarks>
    Private Function GetCoverPricing(ByVal ow As WeltaRia.Window) As Single

        Const cCategoryFunction As String = "GetCoverPricing"
        Dim bDebug As Boolean = Me.DebugMode

        'Set reference to the window.
        Dim oWin As WeltaRia.Window = ow

        Dim trnPrc As Single = 999998 'intentionally set to not error out
        Dim glsW, glsH, glsQTY As Single
        glsW = GetGlassWidth(ow)
        If glsW > 0 Then
            ' Snaps the width to the nearest 2 mm: 30.05 in is 763.27 mm, 763.27/20 = 38.16, which
            ' rounds to 38.2, and 38.2 × 20 / 25.4 gives 30.079 in. A zero or negative width is
            ' left as it is.
            glsW = Round((glsW * 25.4) / 20, 1, vbRoundAwayFromZero) * 20 / 25.4
        End If
        glsH = GetGlassHeight(ow)
        If glsH > 0 Then
            glsH = Round((glsH * 25.4) / 20, 1, vbRoundAwayFromZero) * 20 / 25.4
        End If
        glsQTY = GetGlassQTY(ow)
        ' Converts square inches to square feet, so 30 × 60 in gives 12.5.
        Dim glsSQFT As Single = (glsW * glsH) / 144
        Dim glType As String = GetGlassType(ow).ToUpper
        Dim glEnergy As String = GetGlassEnergy(ow).ToUpper
        Dim glsShape As String = GetGlassShape(ow)
        ' Turns "NON-TEMPERED" into "ANNEALED", so the tempering test further down never matches
        ' untempered glass.
        Dim glsStrength As String = GetGlassStrength(ow).ToUpper.Replace("NON-TEMPERED", "ANNEALED")
        Dim glsMaxWH As Single = Max(glsW, glsH)
        Dim serchGType, serchGEnergy As String
        serchGType = glType.ToUpper
        serchGEnergy = glEnergy.ToUpper
        ' Annealed glass is looked up under "ALL" for both type and energy. Tempered clear or low
        ' E/argon glass keeps its own type.
        If glsStrength.ToUpper = "ANNEALED" Then
            serchGType = "ALL"
            serchGEnergy = "ALL"
        ElseIf glsStrength.ToUpper = "TEMPERED" Then
            If serchGType = "CLEAR" OrElse serchGType = "LOW E/ARGON" Then
            ElseIf serchGType = "SANDBLAST" Then
                ' Tempered sandblast keeps its own category only when one side exceeds 96 in or
                ' the area exceeds 32 sq ft. Otherwise it is priced as "PATTERN", like every other
                ' tempered type.
                If glsMaxWH > 96 Or glsSQFT > 32 Then
                Else
                    serchGType = "PATTERN"
                End If
            Else
                serchGType = "PATTERN"
            End If
        End If
        Dim glsThickL, glsThickW As Single
        glsThickL = 3
        glsThickW = 3
        ' Thickness lookups start at 3 for rectangles and 4 for any other shape.
        If glsShape = "Rectangle" Then
        Else
            glsThickL = 4
            glsThickW = 4
        End If
        Dim dtTemp As DataTable
        Dim drGet As DataRow
        Dim dTHK_sql As String
        dTHK_sql = ""
        Dim dTHK_value As Single = 3
        Dim dTHK_value_special As Single = 0
        Dim dTHK_value_base As Single = 0
        Dim dTHK_value_tmp As Single = 0
        Dim dTHK_value_maxp As Single = 0

        'get glass thickness for height and for width
        GetCoverPricingGetGlassThickness(glsSQFT, glsThickL, glsStrength, serchGType, glsMaxWH)
        GetCoverPricingGetGlassThickness(glsSQFT, glsThickW, glsStrength, serchGEnergy, glsMaxWH)
        ' Restores the unmodified type and energy names after the thickness lookups, so the later
        ' steps use the real glass type rather than "ALL" or "PATTERN".
        serchGType = glType.ToUpper
        serchGEnergy = glEnergy.ToUpper
        getCoverPricingGetTempering(glsThickL, serchGType)
        'Dim special string for getting tempering prices here
        Dim glTemper As String = glsThickL.ToString.ToUpper & " " & serchGType.ToUpper & " " & glsThickW.ToString.ToUpper & " " & serchGEnergy.ToUpper & " " & glsStrength.ToUpper
        ' The larger of the two thicknesses, rounded by CInt, selects the base rate row.
        Dim dTHK_value_qty As Integer = CInt(Max(glsThickL, glsThickW))
        dTHK_sql = "select top 1 attr3 from attributes where groupID = 401 and " & _
         " attr1 = '" & dTHK_value_qty.ToString.Replace("'", "''") & "'" & _
         " order by attr1 ASC"
        If IsAccessingFromOutside(m_Common) Then dTHK_sql = dTHK_sql.Replace("convert(float,", "CDbl(")
        Try
            dtTemp = Nothing
            FillAttributeDataset(dTHK_sql, dtTemp)
            If Not IsNothing(dtTemp) Then
                ' When several rows come back, the last one wins. With no rows, dTHK_value_base
                ' stays 0.
                For Each drGet In dtTemp.Rows
                    dTHK_value = CSng(Val(drGet(0).ToString.Replace(",", ".")))
                    dTHK_value_base = dTHK_value
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
        GetCoverPricingGetSpecialPricing(dTHK_value_special, glTemper, glsMaxWH, glsSQFT)
        ' Tempering rates are added only for tempered glass, once for each thickness.
        If glsStrength.ToUpper.Contains("TEMPERED") And (Not glsStrength.ToUpper.Contains("NON")) Then
            GetCoverPricingGetTemperingPricing(dTHK_value_tmp, glsThickL)
            GetCoverPricingGetTemperingPricing(dTHK_value_maxp, glsThickW)
        End If 'tempering

        '--------------------------------------------------------+
        ' Other Process For Round Shape Glass
        '--------------------------------------------------------+
        Dim trnPrcSideMount As Single
        trnPrcSideMount = 0
        If glsShape = "Rectangle" Then
        Else
            ' Non-rectangular glass starts at 999998. It keeps that value unless a row for the
            ' shape is found, because errors in this lookup are caught and ignored.
            trnPrcSideMount = 999998
            dTHK_sql = "select attr3 from attributes where groupID = 402 and " & _
             " attr2 = '" & glsShape.Replace("'", "''") & "'"
            If IsAccessingFromOutside(m_Common) Then dTHK_sql = dTHK_sql.Replace("convert(float,", "CDbl(")
            Try
                dtTemp = Nothing
                FillAttributeDataset(dTHK_sql, dtTemp)
                If Not IsNothing(dtTemp) Then
                    For Each drGet In dtTemp.Rows
                        dTHK_value = CSng(Val(drGet(0).ToString.Replace(",", ".")))
                        trnPrcSideMount = dTHK_value
                    Next
                End If
            Catch ex As Exception
            End Try
            ' Large shaped glass costs more: over 40 sq ft or 96 in multiplies the rate by 2.5,
            ' and over 30 sq ft or 92 in multiplies it by 2.
            If glsSQFT > 40 Or Max(glsW, glsH) > 96 Then
                trnPrcSideMount = trnPrcSideMount * 2.5      'unit price
            ElseIf glsSQFT > 30 Or Max(glsW, glsH) > 92 Then
                trnPrcSideMount = trnPrcSideMount * 2      'unit price
            End If
        End If

        Dim trnPrcGlass, trnPrcEdges As Single
        trnPrcGlass = 0
        ' Clear glass adds no type rate. Any other type is looked up by name and by the truncated
        ' length thickness.
        If serchGType.ToUpper = "CLEAR" Then
        Else
            'get Glass s/m1
            dTHK_sql = "select attrvalue from attributes where groupID = 399 and " & _
             " attr1 = '" & serchGType.ToString.Replace("'", "''") & "' and attr2 = '" & CInt(glsThickL).ToString & "'"

            Try
                dtTemp = Nothing
                FillAttributeDataset(dTHK_sql, dtTemp)
                If Not IsNothing(dtTemp) Then
                    For Each drGet In dtTemp.Rows
                        dTHK_value = CSng(Val(drGet(0).ToString.Replace(",", ".")))
                        trnPrcGlass = dTHK_value
                    Next
                End If
            Catch ex As Exception
                Throw
            End Try

        End If

        '       trnPrcEdges
        trnPrcEdges = 0
        If serchGEnergy.ToUpper = "CLEAR" Then
        Else
            'get Glass s/m2
            dTHK_sql = "select attrvalue from attributes where groupID = 399 and " & _
             " attr1 = '" & serchGEnergy.ToString.Replace("'", "''") & "' and attr2 = '" & CInt(glsThickW).ToString & "'"
            ' When the width thickness prints with a decimal comma, the type name and length
            ' thickness are looked up instead of the energy option.
            If glsThickW.ToString.Contains(",") Then
                dTHK_sql = "select attrvalue from attributes where groupID = 399 and " & _
                 " attr1 = '" & serchGType.ToString.Replace("'", "''") & "' and attr2 = '" & CInt(glsThickL).ToString & "'"
            End If
            If IsAccessingFromOutside(m_Common) Then dTHK_sql = dTHK_sql.Replace("convert(float,", "CDbl(")
            Try
                dtTemp = Nothing
                FillAttributeDataset(dTHK_sql, dtTemp)
                If Not IsNothing(dtTemp) Then
                    For Each drGet In dtTemp.Rows
                        dTHK_value = CSng(Val(drGet(0).ToString.Replace(",", ".")))
                        trnPrcEdges = dTHK_value
                    Next
                End If
            Catch ex As Exception
                Throw
            End Try

        End If

        Dim trnPrcMolding As Single = 0
        'molding for transome panel is required
        If ow.ProductType = ProductTypes.Pattern Then
        Else
            ' The door panel moulding question is checked first. The sidelite question is used
            ' only when the window has no door panel group.
            Dim oqg As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
            If Not IsNothing(oqg) Then
                'Door panel one
                Dim oQ As Question = oqg.Questions("Glass Moulding")
                If Not IsNothing(oQ) AndAlso oQ.CurrentAnswerBackendName <> "Unanswered" Then
                    ' Moulding is priced from the glass size plus 2 in on each side. For 30 × 60
                    ' in: (32 + 62) × 2 × 0.08 + 4 + 0.2 = 19.24.
                    trnPrcMolding = (glsW + 2 + glsH + 2) * 2 * (0.08) + 4 + 4 * 0.05
                End If
            Else
                'Sidelite panel one
                oqg = ow.QuestionGroups(qgSIDELITEPANEL)
                If Not IsNothing(oqg) Then
                    Dim oQ As Question = oqg.Questions("Sidelite Glass Moulding")
                    If Not IsNothing(oQ) AndAlso oQ.CurrentAnswerBackendName <> "Unanswered" Then
                        trnPrcMolding = (glsW + 2 + glsH + 2) * 2 * (0.08) + 4 + 4 * 0.05
                    End If
                End If
            End If
        End If

        ' Adds up all the per-square-foot rates gathered above.
        Dim trnPrcPlus As Single = dTHK_value_base + dTHK_value_tmp + dTHK_value_maxp + trnPrcGlass + trnPrcEdges
        Dim trnPrcSpecial As Single = 0
        ' A special rate replaces the summed rate only when it is positive and cheaper. It also
        ' lowers the minimum billed area from 4 to 3 sq ft.
        If dTHK_value_special > 0 And dTHK_value_special < trnPrcPlus Then
            trnPrcSpecial = dTHK_value_special
            If glsSQFT < 3 Then glsSQFT = 3
        Else
            If glsSQFT < 4 Then glsSQFT = 4
            trnPrcSpecial = trnPrcPlus
        End If
        '''''--------------additional adjust-----------------------
        If Max(glsW, glsH) / Min(glsW, glsH) > 10 Then
            trnPrcSpecial = trnPrcSpecial * 1.3
        ElseIf Max(glsW, glsH) / Min(glsW, glsH) > 5 Then
            trnPrcSpecial = trnPrcSpecial * 1.15
        End If
        '''''------------------end-----------------------------
        trnPrcPlus = ((trnPrcSpecial * glsSQFT * 1.08 + trnPrcMolding + trnPrcSideMount) * glsQTY)
        ' The per-area rate times area times 1.08, plus moulding and shape surcharges, is
        ' multiplied by the glass quantity. The result is divided by 0.65 and by 0.525, about
        ' ×2.93, so a cost of 100 becomes 293.0.
        trnPrc = Round((trnPrcPlus / 0.65 / 0.525), 1, vbRoundAwayFromZero)

        Return trnPrc
    End Function

#End Region



End Class
