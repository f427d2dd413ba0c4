' Computes bill-of-materials values for a configured order from the answers stored in each
' window's question groups. The results include a brickmould cut height, whether the order
' contains certain slab styles or an outswing main unit, whether a unit's slab, frame or glass
' moulding is painted, and counts of painted units and painted parts. The paint checks feed the
' counters: the unit counter calls the frame, glass moulding and slab checks for every window of
' the parent common, and the all-units part counter sums the per-unit part counter. Most methods
' catch every exception and fall back to a default, so a missing question or group yields False, 0
' or -1 rather than an error.
Imports System.Collections.Generic
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.PK4Interface
Imports ZALDETIA.DataAccessInterface


Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials


    ''' <summary>
    ''' Scans every window set for the largest top (EndY) and right (EndX) edges, and reads sill and
    ''' brickmould answers from each non-door window. It then picks a secondary sill width from the
    ''' sill depth, chooses a formula by sill type, and rounds the result to the nearest 1/16. Each
    ''' window overwrites the read values, so the last window that answered a question decides it.
    ''' Any exception outside the per-question guards returns whatever height had been reached,
    ''' which is 0 if the failure came before the formula.
    ''' </summary>
    Public Function GetBrickmouldCutHeight(ByVal oc As VSACommon) As Double
        Dim dBrickHei As Double = 0
        Try
            Dim dFMHeight As Double = 0
            Dim sSillType As String = ""
            Dim sSillBrickMould As String = ""
            Dim dExtSillWidth As Double = 0
            Dim dBrickmouldSillWidth As Double = 0
            Dim dSecondarySillWidth As Double = 0
            Dim dPrimSill As Double = 0
            Dim dFMHeight2ndpc As Double = 0
            Dim dTopR As Double = 0
            Dim dRightR As Double = 0
            Dim dBrickW As Double = 0
            Dim dFMHeight2ndOld As Double = 0
            Dim dBaseJamb As Double

            ' The slope angle is in degrees and is converted to radians below because Math.Sin
            ' expects radians.
            Const dAngle As Double = 6
            Dim dAngleRad As Double
            Dim dHFJ1st As Double


            dAngleRad = dAngle / 180.0 * 3.141592653589793
            dHFJ1st = 3.141592653589793 / 4
            dBaseJamb = 0

            ' dTopR and dRightR start at 0, so window sets with only negative extents leave them
            ' at 0. Doors still count toward these extents even though their answers are skipped.
            For Each ows As Windowset In oc.WindowSets
                If ows.EndY > dTopR Then
                    dTopR = ows.EndY
                End If
                If ows.EndX > dRightR Then
                    dRightR = ows.EndX
                End If
                ' Only non-door window sets supply sill, brickmould and jamb answers; door units
                ' are ignored for those reads.
                If ows.ProductType <> ProductTypes.Door Then
                    For Each ow As Window In ows.Windows
                        ' Each read has its own Try so that a window lacking one question keeps
                        ' the value from an earlier window instead of aborting the whole scan.
                        Try
                            If (Not ow.QuestionGroups("Frame").Questions(qFRAME__SILL_TYPE).CurrentAnswerBackendName Is Nothing) And (ow.QuestionGroups("Frame").Questions(qFRAME__SILL_TYPE).CurrentAnswerBackendName <> "Unanswered") Then
                                sSillType = ow.QuestionGroups("Frame").Questions(qFRAME__SILL_TYPE).CurrentAnswerBackendName
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            If (Not ow.QuestionGroups("Frame").Questions("Sill Extended to sit brickmould").CurrentAnswerBackendName Is Nothing) And (ow.QuestionGroups("Frame").Questions("Sill Extended to sit brickmould").CurrentAnswerBackendName <> "Unanswered") Then
                                sSillBrickMould = ow.QuestionGroups("Frame").Questions("Sill Extended to sit brickmould").CurrentAnswerBackendName
                            End If
                        Catch ex As Exception

                        End Try
                        ' The exterior width comes from GetExtJambWidth and is added below to the
                        ' brickmould sill width to get the total projection over the sill.
                        Try
                            dExtSillWidth = GetExtJambWidth(ow)
                        Catch ex As Exception

                        End Try
                        Try
                            dFMHeight = ow.QuestionGroups("Frame").Questions("Brickmould Height (tip to tip)").CurrentFloatValue
                        Catch ex As Exception

                        End Try
                        Try
                            dBrickW = ow.QuestionGroups("Frame").Questions("Brickmould Width (tip to tip)").CurrentFloatValue
                        Catch ex As Exception

                        End Try
                        ' The order of the Contains tests matters. "PVC Capped Wood Brickmould,
                        ' Ext Sill 1 1/4" contains the text "Wood Brickmould, Ext Sill 1 1/4", so
                        ' it must be tested first. The bare "2" test comes last because the
                        ' earlier names also match it. An answer matching none of them keeps the
                        ' previous width.
                        Try
                            If ow.QuestionGroups("Frame").Questions("Brickmould or Nail Fin").CurrentAnswerBackendName.Contains("PVC Capped Wood Brickmould, Ext Sill 1 1/4") Then
                                dBrickmouldSillWidth = CSng(9 / 8)
                                ' GoTo leave exits the Try and continues with the sill depth read.
                                GoTo leave
                            ElseIf ow.QuestionGroups("Frame").Questions("Brickmould or Nail Fin").CurrentAnswerBackendName.Contains("Wood Brickmould, Ext Sill 1 1/4") Then
                                dBrickmouldSillWidth = CSng(1.0625)
                                GoTo leave

                            ElseIf ow.QuestionGroups("Frame").Questions("Brickmould or Nail Fin").CurrentAnswerBackendName.Contains("Contour Wood Brickmould 2""") Then
                                dBrickmouldSillWidth = CSng(1.0625)
                                GoTo leave

                            ElseIf ow.QuestionGroups("Frame").Questions("Brickmould or Nail Fin").CurrentAnswerBackendName.Contains("PVC Brickmould") Then
                                If HasWeldedPVCUnit(oc) Then
                                    dBrickmouldSillWidth = CSng(9 / 8)
                                Else
                                    dBrickmouldSillWidth = CSng(9 / 8)
                                End If
                                GoTo leave

                            ElseIf ow.QuestionGroups("Frame").Questions("Brickmould or Nail Fin").CurrentAnswerBackendName.Contains("2") Then
                                If ow.QuestionGroups("Frame").Questions("Brickmould or Nail Fin").CurrentAnswerBackendName.Contains("PVC") Then
                                    dBrickmouldSillWidth = CSng(20 / 16)
                                Else
                                    dBrickmouldSillWidth = CSng(19 / 16)
                                End If
                            End If
                        Catch ex As Exception

                        End Try
leave:
                        ' Sill depth selects the secondary sill width after the loop. Base jamb
                        ' depth only matters for the 6 9/16 depth case.
                        Try
                            dPrimSill = ow.QuestionGroups("Frame").Questions(qFRAME__SILL_DEPTH).CurrentFloatValue
                        Catch ex As Exception

                        End Try
                        Try
                            dBaseJamb = ow.QuestionGroups("Frame").Questions(qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
                        Catch ex As Exception

                        End Try
                    Next
                End If
            Next
            ' Maps the primary sill depth to a secondary sill width. For example, 8.5 gives 7.25,
            ' and 6 9/16 with a base jamb of 4 9/16 falls through to 4 9/16. The CSng values
            ' compared here are exact fractions of 1/16, so the Double equality tests match exact
            ' answers.
            If (dPrimSill = CSng(5.5) Or dPrimSill = CSng(6.75) Or dPrimSill = CSng(7.5)) Then
                dSecondarySillWidth = CSng(5.5)
            ElseIf (dPrimSill = CSng(7.25) Or dPrimSill = CSng(8.5) Or dPrimSill = CSng(9.25) Or dPrimSill = CSng(11.25)) Then
                dSecondarySillWidth = CSng(7.25)
            ElseIf (dPrimSill = CSng(6 + 9 / 16) And dBaseJamb <> CSng(4 + 9 / 16)) Or dPrimSill = CSng(7 + 13 / 16) Or dPrimSill = CSng(8 + 9 / 16) Then
                dSecondarySillWidth = CSng(6 + 9 / 16)
            Else
                dSecondarySillWidth = CSng(4 + 9 / 16)
            End If
            ' A low sill overrides the mapping above: 6 9/16 stays 6 9/16, and every other depth
            ' becomes 4 9/16. The test is case-insensitive.
            If sSillType.ToUpper.Contains("LOW") Then

                If dPrimSill = CSng(6 + 9 / 16) Then
                    dSecondarySillWidth = CSng(6 + 9 / 16)
                Else

                    dSecondarySillWidth = CSng(4 + 9 / 16)

                End If

            End If
            ' Half of how far the brickmould width exceeds the rightmost edge, which is the margin
            ' added on each side. For example, a brickmould width of 40 with a right edge of 36
            ' gives 2.
            dFMHeight2ndpc = (dBrickW - dRightR) / 2.0


            ' Brickmould sitting on the ground uses the entered tip-to-tip height directly. This
            ' branch is checked before the sill type branches, so it wins over them.
            If sSillBrickMould.ToUpper.Contains("GROUND") Then

                dBrickHei = dFMHeight


            ElseIf sSillType.Contains("Handicapped") Then
                ' A sill type containing "Handicapped" (case-sensitive) adds the side margin to
                ' the top edge and subtracts 0.5, with no slope term.
                dBrickHei = dTopR + dFMHeight2ndpc - 0.5


            ElseIf dExtSillWidth + dBrickmouldSillWidth < dSecondarySillWidth Or sSillType.ToUpper.Contains("LOW") Then '415 item 0013254
                ' When the projection is narrower than the secondary sill, or for a low sill, the
                ' offset is 2.5 - 15/16 = 1.5625. The full projection times sin(6°) is then added.
                ' For example, top 50, margin 2, projection 4 + 1.0625 and secondary 5.5 give 50 +
                ' 2 - 1.5625 + 5.0625 × 0.1045 ≈ 50.967.
                dFMHeight2ndOld = (2 + 1.0 / 2.0) - 15.0 / 16.0
                dBrickHei = dTopR + dFMHeight2ndpc - dFMHeight2ndOld + (dExtSillWidth + dBrickmouldSillWidth) * Math.Sin(dAngleRad)

            Else
                ' Otherwise the offset is 13/32 + 1/2 = 0.90625, and only the projection beyond
                ' the secondary sill width is multiplied by the slope.
                dFMHeight2ndOld = (13.0 / 16.0 / 2.0) + 1.0 / 2.0
                dBrickHei = dTopR + dFMHeight2ndpc - dFMHeight2ndOld + (dExtSillWidth + dBrickmouldSillWidth - dSecondarySillWidth) * Math.Sin(dAngleRad)

            End If
            ' Snaps to the nearest 1/16 by dividing, rounding and multiplying back. For example,
            ' 50.967 / 0.0625 ≈ 815.47 rounds to 815, giving 50.9375. Math.Round uses banker's
            ' rounding, so an exact half step goes to the even count.
            dBrickHei = Math.Round(dBrickHei / (1.0 / 16.0)) * 1.0 / 16.0 'using 0.0625 casued an issue where 1/16 was removed from the brickmould height
        Catch ex As Exception

        End Try
        Return dBrickHei
    End Function

    ''' <summary>
    ''' Returns True as soon as any window's door panel steel slab style is one of the four listed
    ''' names. A Nothing common or a window without the door panel group is skipped. An exception
    ''' returns False, since any match has already returned.
    ''' </summary>
    Public Function HasNovatechDesignCollectionSlab(ByVal oc As VSACommon) As Boolean
        Dim bHasSlab As Boolean = False
        Try
            If oc IsNot Nothing Then
                'for each slab (windowset)
                For Each ows As Windowset In oc.WindowSets
                    'for each unit in the slab (window)
                    For Each ow As Window In ows.Windows
                        If ow IsNot Nothing Then
                            Dim qGroup As QuestionGroup = ow.QuestionGroups(qgDOORPANEL)
                            If qGroup IsNot Nothing Then
                                Dim oDPSlabStyle As Question = qGroup.Questions(qDOORPANELSTEELSLABSTYLE)
                                ' Each window resets the flag, so only the current window's answer
                                ' decides. The early Return below keeps a match from being
                                ' overwritten by later windows.
                                Select Case oDPSlabStyle.CurrentAnswerBackendName
                                    Case "5-Panel Linea"
                                        bHasSlab = True
                                    Case "Mundo Slab"
                                        bHasSlab = True
                                    Case "Oso Slab"
                                        bHasSlab = True
                                    Case "Urbano"
                                        bHasSlab = True
                                    Case Else
                                        bHasSlab = False
                                End Select
                                If bHasSlab Then Return True
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception

        End Try
        Return bHasSlab

    End Function

    ''' <summary>
    ''' Only door units are checked; they delegate to the common overload through their parent
    ''' common. Every other product type returns False.
    ''' </summary>
    Public Function HasOutswingMainWindow(ByVal ow As Window) As Boolean
        Dim bHasOutswing As Boolean = False
        If ow.ProductType = ProductTypes.Door Then
            If ow IsNot Nothing Then
                If ow.ParentCommon IsNot Nothing Then
                    bHasOutswing = HasOutswingMainWindow(ow.ParentCommon)
                End If
            End If
        End If
        Return bHasOutswing
    End Function

    ''' <summary>
    ''' Finds the first window of the common that IsThisWindowTheMainUnit accepts. It returns True
    ''' only if that window's swing orientation answer contains "OUTSWING" in any case. A Nothing
    ''' common, or no main unit, gives False.
    ''' </summary>
    Public Function HasOutswingMainWindow(ByVal oCommon As VSACommon) As Boolean
        Dim bHasOutswing As Boolean = False
        Dim oMainWindow As Window = Nothing
        If oCommon IsNot Nothing Then
            For Each ow As Window In oCommon.Windows
                If IsThisWindowTheMainUnit(ow) = True Then
                    oMainWindow = ow
                    Exit For
                End If
            Next
        End If
        If oMainWindow IsNot Nothing Then
            Dim sSwingOrientation As String = ""
            ' Only the first main unit found is examined, because the loop exits on the first
            ' match.
            sSwingOrientation = GetAnswerBackendName(oMainWindow, qgUNITTYPE, "Swing Orientation").ToUpper
            If sSwingOrientation.Contains("OUTSWING") Then
                bHasOutswing = True
            End If
        End If
        Return bHasOutswing
    End Function

    ''' <summary>
    ''' Decides in stages. A fiberglass slab with either fiberglass painting answer equal to "PAINT"
    ''' is painted. A steel slab answered "YES (EXTERIOR AND INTERIOR SAME)" is painted. Otherwise
    ''' the paint answer gates the per-color checks, and any exception returns False.
    ''' </summary>
    Private Function PAINT_IsSlabPainted(ByVal ow As ParadigmPlus.Window) As Boolean
#Region "Informations"
        '    
        'user story number: US00000117	US00000118	US00000119	US00000226

        'Description: This function will return true/false if the slab of the window is painted
        '                
        'Question Group:    Color and finish [qgCOLORANDFINISH]
        'Question:          Paint            [qCOLORFINISHPaint]
        '                   YES (EXTERIOR AND INTERIOR SAME)
        '                   EXTERIOR
        '                   INTERIOR
        'Mod Requirement: Mod 32
        'Specification    4.9
        'Potential exception(s): None
        '    
#End Region
        Dim bIsPainted As Boolean = False

        Try
            ' The general paint answer is read once and reused by the steel and gating tests
            ' below.
            Dim sAnswer As String = GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISHPaint)
            'IO-14219 : added or condition 
            'IO-14273
            If GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE_SLABMATERIAL) = "FIBERGLASS" Then
                'If fiberglass slab then do not check for verticcal questions 
                If GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORFIBERGLASSSLABPAINTING) = "PAINT" OrElse _
                   GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORFIBERGLASSSLABPAINTING) = "PAINT" Then
                    ' A fiberglass slab without a "PAINT" answer does not return here; it
                    ' continues to the general color checks below.
                    bIsPainted = True
                    Return bIsPainted
                End If
            End If

            'IO-14273
            If GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE_SLABMATERIAL) = "STEEL" Then
                If sAnswer.Contains("YES (EXTERIOR AND INTERIOR SAME)") = True Then
                    bIsPainted = True
                    Return bIsPainted
                End If
            End If

            ' The empty Then branch lets a steel slab whose answer mentions EXTERIOR go on to the
            ' color checks. Any other unit goes on only if its answer mentions INTERIOR, which
            ' includes the "YES (EXTERIOR AND INTERIOR SAME)" answer for non-steel slabs. Exit
            ' Function returns False.
            If GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE_SLABMATERIAL) = "STEEL" AndAlso sAnswer.Contains("EXTERIOR") Then
            ElseIf Not sAnswer.Contains("INTERIOR") Then
                Exit Function
            End If

            'verify exterior and interior paint color answer
            'If steel slab and if exterior and interior paint = YES then we never reach this code //
            ' checkboxes concern here because going by this way the seprate color are not accounted 
            ' hence check from it's own paint color answer if it has been paint 
            ' For example : Exterior vertical color is an answer and interior horizontal is answered means 
            ' it paint that is why this condtion executng earlier 
            If GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORPAINTCOLOR) = "EXTERIOR PAINTED ALL SAME COLOR" OrElse _
               GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORPAINTCOLOR) = "INTERIOR PAINTED ALL SAME COLOR" Then
                ' The "all same color" answer on either side marks the slab painted. Failing that,
                ' a visible exterior or interior slab color question answered anything other than
                ' "NO PAINT" does, with exterior tested first. A hidden question is ignored
                ' whatever its stored answer.
                bIsPainted = True
            ElseIf GetQuestion(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORSLABCOLOR) IsNot Nothing AndAlso _
               GetQuestion(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORSLABCOLOR).Visible AndAlso _
               GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORSLABCOLOR) <> "NO PAINT" Then

                bIsPainted = True
            ElseIf GetQuestion(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORSLABCOLOR) IsNot Nothing AndAlso _
             GetQuestion(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORSLABCOLOR).Visible AndAlso _
             GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORSLABCOLOR) <> "NO PAINT" Then

                bIsPainted = True
            End If

        Catch ex As Exception
            bIsPainted = False
        End Try

        Return bIsPainted

    End Function


    ''' <summary>
    ''' "YES (EXTERIOR AND INTERIOR SAME)" is painted outright. An answer mentioning EXTERIOR or
    ''' INTERIOR is painted if either side is "all same color" or any listed frame-related color is
    ''' answered. Any other answer, or an exception, gives False.
    ''' </summary>
    Private Function PAINT_IsFramePainted(ByVal ow As ParadigmPlus.Window) As Boolean
#Region "Informations"
        '    
        'user story number: US00000117	US00000118	US00000119	US00000226

        'Description: This function will return true/false if the frame of the window is painted
        '                
        'Question Group:    Color and finish [qgCOLORANDFINISH]
        'Question:          Paint            [qCOLORFINISHPaint]
        '                   YES (EXTERIOR AND INTERIOR SAME)
        '                   EXTERIOR
        '                   INTERIOR
        'Mod Requirement: Mod 32
        'Specification    4.9
        'Potential exception(s): None
        '    
#End Region
        Dim bIsPainted As Boolean = False

        Try
            Dim sAnswer As String = GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISHPaint)
            'verify exterior and interior paint color answer
            If sAnswer.Contains("YES (EXTERIOR AND INTERIOR SAME)") = True Then
                bIsPainted = True
                Return bIsPainted
            Else
                If sAnswer.Contains("EXTERIOR") OrElse sAnswer.Contains("INTERIOR") Then
                    'verify exterior and interior paint color answer
                    If GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORPAINTCOLOR) = "EXTERIOR PAINTED ALL SAME COLOR" OrElse _
                       GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORPAINTCOLOR) = "INTERIOR PAINTED ALL SAME COLOR" Then
                        bIsPainted = True
                    Else
                        ' Collects nine frame-related color answers: general paint color, exterior
                        ' and interior color, stopper, frame capping (both sides), post (both
                        ' sides) and brickmould. One real answer among them is enough.
                        Dim qValues As List(Of String) = New List(Of String)
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISHPaintColor))
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORCOLOR))
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORCOLOR))
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORFRAMESTOPPERCOLOR))
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORFRAMECAPPINGCOLOR))
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORPOSTCOLOR))
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORFRAMECAPPINGCOLOR))
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORPOSTCOLOR))
                        qValues.Add(GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__BRICKMOULDCOLOR))

                        For Each sValue As String In qValues

                            ' An empty, "NO PAINT" or "UNANSWERED" value does not count; anything
                            ' else does. The test is an exact match, so other casings count as
                            ' painted.
                            If sValue <> "" AndAlso sValue <> "NO PAINT" AndAlso _
                               sValue <> "UNANSWERED" Then
                                bIsPainted = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            bIsPainted = False
        End Try

        Return bIsPainted

    End Function

    ''' <summary>
    ''' Applies only when the base product has a visible, answered glass moulding that is not "NO
    ''' GLASS MOULDING". The door panel question is tried first, then the sidelite panel question.
    ''' Without one, the method returns False before looking at any paint answers.
    ''' </summary>
    Private Function PAINT_IsGlassMouldingPainted(ByVal ow As ParadigmPlus.Window) As Boolean
#Region "Informations"
        '    
        'Description: This function will return true/false if the glassmoulding of the product is painted or not
        '                
        'Question Group:    [qgDOORPANEL] [qDOORPANELGLASSMOULDING]
        '                   [qgSIDELITEPANEL] [qSIDELITEGLASSMOULDING]
        'Question:          [qCOLORFINISHPaint]
        '                   YES (EXTERIOR AND INTERIOR SAME)
        '                   EXTERIOR
        '                   INTERIOR
        'Mod Requirement: Mod 32
        'Specification    4.9
        'Potential exception(s): None
        '    
#End Region
        Dim bIsPainted As Boolean = False

        Try
            ' The paint answer is read before the glass moulding gate but used only after it
            ' passes.
            Dim sAns As String = GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISHPaint)

            'Are we doing a check here for the first answer
            If GetQuestionBaseProduct(ow, qgDOORPANEL, qDOORPANELGLASSMOULDING) IsNot Nothing AndAlso _
               GetQuestionBaseProduct(ow, qgDOORPANEL, qDOORPANELGLASSMOULDING).Visible AndAlso _
               GetAnswerBackendNameBaseProduct(ow, qgDOORPANEL, qDOORPANELGLASSMOULDING) <> "" AndAlso _
               GetAnswerBackendNameBaseProduct(ow, qgDOORPANEL, qDOORPANELGLASSMOULDING) <> "UNANSWERED" AndAlso _
               GetAnswerBackendNameBaseProduct(ow, qgDOORPANEL, qDOORPANELGLASSMOULDING) <> "NO GLASS MOULDING" Then

            ElseIf GetQuestionBaseProduct(ow, qgSIDELITEPANEL, qSIDELITEGLASSMOULDING) IsNot Nothing AndAlso _
                   GetQuestionBaseProduct(ow, qgSIDELITEPANEL, qSIDELITEGLASSMOULDING).Visible AndAlso _
                   GetAnswerBackendNameBaseProduct(ow, qgSIDELITEPANEL, qSIDELITEGLASSMOULDING) <> "" AndAlso _
                   GetAnswerBackendNameBaseProduct(ow, qgSIDELITEPANEL, qSIDELITEGLASSMOULDING) <> "UNANSWERED" AndAlso _
                   GetAnswerBackendNameBaseProduct(ow, qgSIDELITEPANEL, qSIDELITEGLASSMOULDING) <> "NO GLASS MOULDING" Then

            Else
                Exit Function
            End If

            ' After the gate, the logic mirrors the slab and frame checks. "YES (EXTERIOR AND
            ' INTERIOR SAME)", or a side painted all the same color, or a visible exterior or
            ' interior glass moulding color other than "NO PAINT", marks it painted.
            If sAns.Contains("YES (EXTERIOR AND INTERIOR SAME)") = True Then
                bIsPainted = True
            Else
                If sAns.Contains("EXTERIOR") OrElse sAns.Contains("INTERIOR") Then
                    'verify exterior and interior paint color answer
                    If GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORPAINTCOLOR) = "EXTERIOR PAINTED ALL SAME COLOR" OrElse _
                       GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORPAINTCOLOR) = "INTERIOR PAINTED ALL SAME COLOR" Then
                        bIsPainted = True
                    ElseIf GetQuestion(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORGLASSMOULDINGCOLOR) IsNot Nothing AndAlso _
                           GetQuestion(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORGLASSMOULDINGCOLOR).Visible AndAlso _
                           GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__EXTERIORGLASSMOULDINGCOLOR) <> "NO PAINT" Then
                        bIsPainted = True
                    ElseIf GetQuestion(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORGLASSMOULDINGCOLOR) IsNot Nothing AndAlso _
                           GetQuestion(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORGLASSMOULDINGCOLOR).Visible AndAlso _
                           GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISH__INTERIORGLASSMOULDINGCOLOR) <> "NO PAINT" Then
                        bIsPainted = True
                    End If
                End If
            End If

        Catch ex As Exception
            bIsPainted = False
        End Try

        Return bIsPainted

    End Function

    ''' <summary>
    ''' Walks every window in the parent common and adds a weight per painted window according to
    ''' its product type. A window counts as painted if its frame, glass moulding or slab is
    ''' painted. For example, a painted casement and a painted slider give 3 + 4 = 7. Product types
    ''' not listed add 0, and any exception returns -1.
    ''' </summary>
    Private Function PAINT_GetNbPaintedUnits(ByVal ow As ParadigmPlus.Window) As Integer
#Region "Informations"
        '    
        'user story number: US00000117	US00000118	US00000119	US00000226

        'Description: This function will return the number of painted unit(s) in the common of the window passed as parameter
        '                
        'Mod Requirement: Mod 32
        'Specification    4.9
        'Potential exception(s): None
        '    
#End Region
        Dim iPainted As Integer = 0

        Try
            Dim owWS As MIREVELCommon = ow.ParentCommon
            If owWS IsNot Nothing Then

                For Each owp As Window In owWS.Windows
                    ' The slab check runs only when both the frame and glass moulding checks are
                    ' False, so a painted frame skips the slab lookups.
                    If PAINT_IsFramePainted(owp) = False AndAlso PAINT_IsGlassMouldingPainted(owp) = False Then
                        If PAINT_IsSlabPainted(owp) = False Then
                            Continue For
                        End If
                    End If

                    ' Sidelite, bay/bow, double hung, French sidelite and door each add 1.
                    ' Picture, French picture, awning, transom and arch top add 2. Casement adds 3
                    ' and slider adds 4.
                    Select Case owp.ProductType
                        Case ProductTypes.Sidelite
                            iPainted += 1
                        Case ProductTypes.Picturewindow, _
                            ProductTypes.FrenchPicturewindow, _
                            ProductTypes.Awning
                            iPainted += 2
                        Case ProductTypes.Casement
                            iPainted += 3
                        Case ProductTypes.Slider
                            iPainted += 4
                        Case ProductTypes.BayBowWindow
                            iPainted += 1
                        Case ProductTypes.Doublehung
                            iPainted += 1
                        Case ProductTypes.Transom
                            iPainted += 2
                        Case ProductTypes.ArchTopWindow
                            iPainted += 2
                        Case ProductTypes.FrenchSidelite
                            iPainted += 1
                        Case ProductTypes.Door
                            iPainted += 1
                    End Select

                Next

            End If
        Catch ex As Exception
            iPainted = -1
        End Try

        Return iPainted

    End Function

    ''' <summary>
    ''' Counts the painted parts in the unit's multilevel bill of materials. A part counts when its
    ''' "Painted" instruction, trimmed, is non-empty and is none of the excluded values. Any
    ''' exception returns -1, which the all-units counter passes on.
    ''' </summary>
    Private Function PAINT_GetNbPaintedParts_ThisUnit(ByVal ow As ParadigmPlus.Window) As Integer
#Region "Informations"
        '    
        'user story number: US00000117	US00000118	US00000119	US00000226
        '                   US00000143

        'Description: This function will return the number of painted part(s) for the current unit
        '             Trackpoint parts sold by the each are counted by their quantity
        '                
        'Mod Requirement: Mod 32
        'Specification    4.9
        'Potential exception(s): None
        '    
#End Region
        Dim iPaintedPart As Integer = 0

        Try
            Dim mlbl As MultilevelBomList = CreateMLBList(ow)
            For Each bom As MultilevelBom In mlbl
                If bom IsNot Nothing Then
                    For Each part As MultilevelBomPart In bom.Parts
                        If part.Instructions("Painted") IsNot Nothing Then
                            ' Excluded values are checked case-insensitively: "NO", "W141",
                            ' "W137", and any text containing "INSTRUCTION WAS FOUND ON".
                            If part.Instructions("Painted").Value.Trim <> "" AndAlso _
                                part.Instructions("Painted").Value.Trim.ToUpper <> "NO" AndAlso _
                                part.Instructions("Painted").Value.Trim.ToUpper <> "W141" AndAlso _
                                part.Instructions("Painted").Value.Trim.ToUpper <> "W137" AndAlso _
                                part.Instructions("Painted").Value.Trim.ToUpper.Contains("INSTRUCTION WAS FOUND ON") = False Then
                                ' The part is looked up by ID in the Trackpoint data. With no
                                ' table, or an empty one, the part adds 1.
                                Dim dt As DataTable = GetTrackpointPartData(part.ID)
                                If dt IsNot Nothing Then
                                    If dt.Rows.Count > 0 Then
                                        For Each row As DataRow In dt.Rows

                                            ' Each returned row adds to the count. A row with at
                                            ' least seven columns whose seventh column (index 6)
                                            ' is "EA" adds the part quantity rounded; any other
                                            ' row adds 1. For example, one "EA" row with a
                                            ' quantity of 3.6 adds 4, and two non-"EA" rows add 2.
                                            If row.ItemArray.Length >= 7 AndAlso row.Item(6).ToString().ToUpper = "EA" Then
                                                iPaintedPart = iPaintedPart + Math.Round(part.Value)
                                            Else
                                                iPaintedPart = iPaintedPart + 1
                                            End If

                                        Next
                                        'If a tp part number exists and has na's it should not be counted in the qty 
                                        Continue For
                                    Else
                                        iPaintedPart = iPaintedPart + 1
                                    End If
                                Else
                                    iPaintedPart = iPaintedPart + 1
                                End If

                            End If
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            iPaintedPart = -1
        End Try

        Return iPaintedPart

    End Function

    ''' <summary>
    ''' Sums the per-unit painted part counts over every window of the parent common. A Nothing
    ''' parent common gives 0.
    ''' </summary>
    Private Function PAINT_GetNbPaintedParts_AllUnits(ByVal ow As ParadigmPlus.Window) As Integer
#Region "Informations"
        '    
        'user story number: US00000117	US00000118	US00000119	US00000226

        'Description: This function will get the painted parts for all the unit inside the common of the window passed as parameter
        '                
        'Mod Requirement: Mod 32
        'Specification    4.9
        'Potential exception(s): None
        '    
#End Region
        Dim iPaintedPart As Integer = 0

        Try

            Dim owC As MIREVELCommon = ow.ParentCommon
            If owC IsNot Nothing Then

                For Each owp As Window In owC.Windows
                    Dim iUnitParts As Integer = PAINT_GetNbPaintedParts_ThisUnit(owp)
                    ' A -1 from any unit aborts the sum, so a failure is never hidden by adding it
                    ' to other units' counts.
                    If iUnitParts < 0 Then Return -1
                    iPaintedPart = iPaintedPart + iUnitParts
                Next

            End If

        Catch ex As Exception
            iPaintedPart = -1
        End Try

        Return iPaintedPart

    End Function


    ''' <summary>
    ''' True only for a door that both IsDirectSetMulledAsSidelite and IsProductTouchingTheFloor
    ''' accept. IsProductTouchingTheFloor is not called when the first check fails. Non-doors and
    ''' exceptions give False.
    ''' </summary>
    Private Function IsGroundLevelDirectSetSeparateSidelite(ByVal oW As Window)
        Dim bIsGroundLevelDirectSetSeparateSidelite As Boolean = False
        Try

            If oW.ProductType = ProductTypes.Door Then
                If IsDirectSetMulledAsSidelite(oW) AndAlso IsProductTouchingTheFloor(oW) Then
                    bIsGroundLevelDirectSetSeparateSidelite = True
                End If
            End If

        Catch ex As Exception

        End Try
        Return bIsGroundLevelDirectSetSeparateSidelite
    End Function

End Class
