' Sets the locked brickmould width and height cut answers on door windows by adding per-profile
' addons to the opening dimensions, and adjusts related question labels and stop types. For
' sliding doors, SetBrickmouldDimension_slidingDoor picks one of three hard-coded BrickMouldEnum
' tables for each window (2Plus2, 2023 season or the older set). It matches the window's
' brickmould answer against that table and passes a clone of the match to the sliding
' performQAAdjustments. The entrance-door path writes the answers directly and, for non-standard
' sizes, appends a Min/Max range to the labels through alterQuestionDisplayNames. Every Sub here
' wraps its work in an empty Catch, so a failure keeps whatever was already locked or written,
' while the sill-slope function turns a jamb-depth difference into a 6 degree cut addon.
Imports System.Drawing
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Interface
Imports WeltaRia.ProjectData
Imports WeltaRia.ProjectFlow
Imports WeltaRia.QuestionFlow
Imports WeltaRia.TransformationEngine
Imports WeltaRia.User
Imports WeltaRia.WindowClassLibrary
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    Private Sub SetBrickmouldDimension_entranceDoor_performQAAdjustments(ByVal ow As Window, ByVal SelectedBM As BrickMouldEnum, _
                                                            ByVal ConfigurationDimensions As PointF)
        Try
            ' An empty backend name skips everything, so the cut questions stay unlocked and keep
            ' their values.
            Dim bm_size As String = GetAnswerBackendNameBaseProduct(ow, qgFRAME, qFRAME__BRICKMOULD_SIZE)
            If bm_size <> "" Then

                Dim qFRAME__BMWIDTH As Question = GetQuestion(ow, qgFRAME, qFRAME__BRICKMOULD_WIDTH_CUT)
                Dim qFRAME__BMHEIGHT As Question = GetQuestion(ow, qgFRAME, qFRAME__BRICKMOULD_HEIGHT_CUT)
                ' Both questions are locked before either branch, so once a size is answered these
                ' cut values are always set by the system rather than typed in.
                qFRAME__BMWIDTH.Locked = True
                qFRAME__BMHEIGHT.Locked = True

                ' This is a Contains test, so any backend name with STANDARD anywhere in it takes
                ' this branch.
                If bm_size.Contains("STANDARD") Then

                    'lets remove the (min dim) info that might be in the displayname.
                    If qFRAME__BMWIDTH.DisplayName.Contains("(Min") Then
                        ' Cutting one character before "(Min" also drops the space in front of it:
                        ' in "Width (Min: 37 Max: 38)", IndexOf gives 6 and "Width" is kept. This
                        ' undoes the range that alterQuestionDisplayNames appends when the size
                        ' was non-standard.
                        qFRAME__BMWIDTH.DisplayName = qFRAME__BMWIDTH.DisplayName.Substring(0, qFRAME__BMWIDTH.DisplayName.IndexOf("(Min") - 1)
                    End If
                    If qFRAME__BMHEIGHT.DisplayName.Contains("(Min") Then
                        qFRAME__BMHEIGHT.DisplayName = qFRAME__BMHEIGHT.DisplayName.Substring(0, qFRAME__BMHEIGHT.DisplayName.IndexOf("(Min") - 1)
                    End If

                    ' The profile name is matched on uppercase substrings, so the frame-thickness
                    ' correction applies only when Name holds upper-case text.
                    If SelectedBM.Name.Contains("PVC CAPPED") OrElse SelectedBM.Name.Contains("WOOD BRICKMOULD") Then
                        Dim FrameThickness As Single = GetAnswerFloatValue(ow, qgFRAME, qFRAME__JAMB_THICKNESS)
                        ' A negative thickness is treated as a failed lookup, and the throw lands
                        ' in this method's own empty Catch. Both cut values then keep their
                        ' previous values while already locked.
                        If FrameThickness < 0 Then
                            Throw New Exception("ERROR: Could not get the frame thickness to calculate the brickmould tip-to-tip width.")
                        End If
                        ' Each quarter inch of jamb thickness above 1.25 removes half an inch from
                        ' the tip-to-tip width: X=36, WidthAddon 1.5 and thickness 1.5 give 36 +
                        ' 1.5 - 0.5 = 37, and thickness 1.25 gives 37.5.
                        qFRAME__BMWIDTH.CurrentFloatValue = CSng(ConfigurationDimensions.X + SelectedBM.WidthAddon - ((FrameThickness - 1.25) * 2))
                    Else
                        qFRAME__BMWIDTH.CurrentFloatValue = CSng(ConfigurationDimensions.X + SelectedBM.WidthAddon)
                    End If
                    qFRAME__BMHEIGHT.CurrentFloatValue = CSng(ConfigurationDimensions.Y + SelectedBM.HeightAddon)
                Else
                    ' The allowed range runs from WidthAddon minus MinWidthAddon to WidthAddon
                    ' plus MaxWidthAddon beyond the opening, and likewise for height. For example,
                    ' X=36, WidthAddon 2, MinWidthAddon 0.5 and MaxWidthAddon 0.25 give 37.5 to
                    ' 38.25.
                    Dim MinCutPoint As PointF = New PointF(CSng(ConfigurationDimensions.X + SelectedBM.WidthAddon - SelectedBM.MinWidthAddon), CSng(ConfigurationDimensions.Y + SelectedBM.HeightAddon - SelectedBM.MinHeightAddon))
                    Dim MaxCutPoint As PointF = New PointF(CSng(ConfigurationDimensions.X + SelectedBM.WidthAddon + SelectedBM.MaxWidthAddon), CSng(ConfigurationDimensions.Y + SelectedBM.HeightAddon + SelectedBM.MaxHeightAddon))

                    ' The answered values are the nominal size, which lies between the min and max
                    ' shown in the label.
                    qFRAME__BMWIDTH.CurrentFloatValue() = CSng(ConfigurationDimensions.X + SelectedBM.WidthAddon)
                    qFRAME__BMHEIGHT.CurrentFloatValue() = CSng(ConfigurationDimensions.Y + SelectedBM.HeightAddon)
                    'perform qa adjustments for nonstandard sizing. we have min values here.
                    SetBrickmouldDimension_entranceDoor_alterQuestionDisplayNames(qFRAME__BMWIDTH, qFRAME__BMHEIGHT, _
                                                                     MinCutPoint, MaxCutPoint)

                End If

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rewrites each label as its base text plus " (Min: a Max: b)". Single.ToString formats the
    ''' numbers in the current culture.
    ''' </summary>
    Private Sub SetBrickmouldDimension_entranceDoor_alterQuestionDisplayNames(ByVal brickmouldwidth As Question, ByVal brickmouldheight As Question, _
                                                                  ByVal BrickmouldMinDim As PointF, ByVal BrickmouldMaxDim As PointF)
        Try
            ' The check looks for "Min" without the parenthesis. Once a range is appended, the
            ' width label has its range replaced on each update, as the height does.
            If Not brickmouldwidth.DisplayName.Contains("Min") Then
                brickmouldwidth.DisplayName = brickmouldwidth.DisplayName & " (Min: " & BrickmouldMinDim.X.ToString & " Max: " & BrickmouldMaxDim.X.ToString & ")"
            Else
                If brickmouldwidth.DisplayName.Contains("(") Then
                    ' IndexOf("Min") - 2 removes the " (" in front of the old range: "Width (Min:
                    ' 37 Max: 38)" has Min at 7, so the first 5 characters, "Width", are kept. A
                    ' label that contains Min but no parenthesis is left as it is.
                    brickmouldwidth.DisplayName = brickmouldwidth.DisplayName.Substring(0, brickmouldwidth.DisplayName.IndexOf("Min") - 2) & " (Min: " & BrickmouldMinDim.X.ToString & " Max: " & BrickmouldMaxDim.X.ToString & ")"
                End If
            End If

            If Not brickmouldheight.DisplayName.Contains("Min") Then
                brickmouldheight.DisplayName = brickmouldheight.DisplayName & " (Min: " & BrickmouldMinDim.Y.ToString & " Max: " & BrickmouldMaxDim.Y.ToString & ")"
            Else
                If brickmouldheight.DisplayName.Contains("(") Then
                    brickmouldheight.DisplayName = brickmouldheight.DisplayName.Substring(0, brickmouldheight.DisplayName.IndexOf("Min") - 2) & " (Min: " & BrickmouldMinDim.Y.ToString & " Max: " & BrickmouldMaxDim.Y.ToString & ")"
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Applies sliding-door brickmould sizing to every window of every windowset of the door, one
    ''' window at a time.
    ''' </summary>
    Private Sub SetBrickmouldDimension_slidingDoor(ByRef oc As VSACommon, ByVal ConfigurationDimensions As PointF)
        Try
            'VDP 10865. We need to check for 2023 season here.
            Dim bIs2023Slider As Boolean = DoorContainsSlider2023(oc)
            For Each ows As Windowset In oc.WindowSets
                For Each ow As Window In ows.Windows
                    Dim BMMountEnum As BrickMouldEnum
                    Dim BMSizer As String = GetAnswerBackendName(ow, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN)
                    Dim qBMSize As Question = GetQuestion(ow, qgFRAME, qFRAME__BRICKMOULD_SIZE)
                    Dim SillExtended As String = ""
                    SillExtended = GetAnswerBackendNameBaseProduct(ow, qgFRAME, qFRAME__SILL_EXTENDED_TO_SIT_BRICKMOULD)

                    'Case 2Plus2: Brickmould Degree Rule
                    Dim SelectedBMList As List(Of BrickMouldEnum) = Nothing
                    ' 2Plus2 windows always use their own table, whatever the 2023 result.
                    If Not ow.SeriesName = "2Plus2" Then
                        If bIs2023Slider Then
                            SelectedBMList = SetBrickmouldDimension_slidingDoor_buildBMList_Normal2023()
                        Else
                            SelectedBMList = CType(SetBrickmouldDimension_slidingDoor_buildBMList_Normal(), List(Of BrickMouldEnum))
                        End If
                    Else 'case 2Plus2
                        SelectedBMList = CType(SetBrickmouldDimension_slidingDoor_buildBMList_2Plus2(), List(Of BrickMouldEnum))
                    End If


                    'if sill extended is unaswered then don't set brickmould dimension
                    BMMountEnum = Nothing

                    ' With the sill-extension question unanswered, BMMountEnum stays Nothing and
                    ' this window is not sized.
                    If SillExtended = "UNANSWERED" Then
                        'don't set brickmould dimension
                    ElseIf SelectedBMList Is Nothing Then
                        BMMountEnum = New BrickMouldEnum("", 0, 0, 0, 0)
                    Else
                        ' An exact (case-sensitive) match is cloned and ends the search. Otherwise
                        ' any table name contained in the answer is cloned but the loop goes on,
                        ' so a later containing entry overrides an earlier one. For example, an
                        ' answer "PVC Capped Wood Brickmould, 1 1/2"" plus extra text first
                        ' matches "Wood Brickmould, 1 1/2"" and ends on the PVC Capped entry.
                        For Each BMEnum As BrickMouldEnum In SelectedBMList
                            If BMSizer = BMEnum.Name Then
                                BMMountEnum = CType(BMEnum.Clone, BrickMouldEnum)
                                Exit For
                            Else
                                'VDP 11793
                                'if the current brickmould was not found in the master list, 
                                'it could be that the name was edited. So let's check whether the current brickmould contains 
                                'the name of the brickmould in the master list.
                                If BMSizer.Contains(BMEnum.Name) Then
                                    BMMountEnum = CType(BMEnum.Clone, BrickMouldEnum)
                                End If
                            End If
                        Next
                    End If


                    ' The sizing step is reached only when a table entry was matched or
                    ' substituted. An unanswered sill, or an answer that matches no table name,
                    ' leaves Name as Nothing.
                    If BMMountEnum.Name IsNot Nothing Then
                        SetBrickmouldDimension_slidingDoor_performQAAdjustments(ow, BMMountEnum, ConfigurationDimensions)
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    'Prepare and return List(of BrickMouldEnum)
    Private Function SetBrickmouldDimension_slidingDoor_buildBMList_Normal() As Object
        ' A new table is built on each call. Because the function returns Object, the caller must
        ' cast the result back to List(Of BrickMouldEnum), and an exception yields an empty list,
        ' so no window matches.
        Try
            'Prepare List(Of BrickMouldEnum)
            Dim oList As New List(Of BrickMouldEnum)        'ent being used as an ARRAY
            'Brickmould
            oList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.625, 0.625, 0, 0))                   'House
            oList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.625, 0.625, 0, 0))        'House
            oList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.625, 0.625, 0, 0))         'House
            oList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.5, 0.5, 0, 0))         'House
            oList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.5, 0.5, 0, 0))                   'House
            oList.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.5, 1, 0, 0))                                     'Shapes
            oList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.5, 1, 0, 0))                'Shapes
            oList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))      'Shapes
            oList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.5, 1, 0, 0))                                     'Shapes
            oList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.5, 1, 0, 0))                                     'Shapes

            'Return the listr
            Return oList
        Catch ex As Exception
            'Return em list
            Return New List(Of BrickMouldEnum)
        End Try
    End Function
    'Just Switching logic for 2023 on and off...This will have the logic for brickmould for a slider2023
    Private Function SetBrickmouldDimension_slidingDoor_buildBMList_Normal2023() As List(Of BrickMouldEnum)
        ' The 2023 sizing path subtracts HeightAddon rather than adding it, so the negative values
        ' on the 2" entries here must be read with that subtraction in mind. This table also adds
        ' entries that the other two tables do not have.
        Try
            'Prepare List(Of BrickMouldEnum)
            Dim oList As New List(Of BrickMouldEnum)        'ent being used as an ARRAY
            'Brickmould
            oList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.625, 0, 0, 0))                   'House
            oList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.625, 0, 0, 0))        'House
            oList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.625, 0, 0, 0))         'House
            oList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.75, 0, 0, 0))         'House
            oList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.75, 0, 0, 0))                   'House
            oList.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.75, -0.5, 0.5, 0))                                     'Shapes
            oList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.75, -0.5, 0, 0))                'Shapes
            oList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.75, -0.5, 0, 0))                                     'Shapes
            oList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.75, -0.5, 0, 0))                                     'Shapes
            oList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))      'Shapes

            'VDP 8160.
            oList.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 2.625, 1.3125, 0, 0))

            'VDP 11214, Only change from the original slider logic is the brickmould dimension for Wood brickmould, Ext sill 1 1/4 & PVC capped wood brickmould, Ext sill 1 1/4
            'Some of the subcontractors are procuring sliders and extending sill slightly less than what it actually was 
            'so adjusting brickmould dimension so there are no waves in brickmould hand off
            'Difference in slider brickmould dimension update--------
            'here's the original change comparing doors vs sliders vs pvc capped wood brickmould exterior & interior:
            '   Door(s): 0.5" increase in width / 0.125" decrease in height
            'Slider(s): 0.625" increase in width / 0.3125" increase in height
            'So for this Ext. Sill 1 1/4 BM difference:
            '   Door(s): 0.3125" increase in width / 0.3125" in height
            'Slider(s): 0.4375 increase in width / 0.4375" in height
            oList.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.125, 1.0625, 0.5, 0.25))                                     'Shapes
            oList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.125, 1.0625, 0.5, 0.25))                                     'Shapes

            'Return the listr
            Return oList
        Catch ex As Exception
            'Return em list
            Return New List(Of BrickMouldEnum)
        End Try
    End Function
    'Just Switching logic...This will have the logic for brickmould for a 2Plus2 (2-panel sliders)
    Private Function SetBrickmouldDimension_slidingDoor_buildBMList_2Plus2() As Object
        ' This table is chosen for every 2Plus2 window regardless of season. It lacks the
        ' Mastergrain and Ext Sill 1 1/4 wood entries, so those answers are skipped unless they
        ' contain another name from this table.
        Try
            'Prepare List(Of BrickMouldEnum)
            Dim oList As New List(Of BrickMouldEnum)        'ent being used as an ARRAY
            'Brickmould
            oList.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.75, 0.4375, 0, 0))                   'House
            oList.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.75, 0.4375, 0, 0))        'House
            oList.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.75, 0.4375, 0, 0))         'House
            oList.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.625, 0.5, 0, 0))         'House
            oList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.625, 0.5, 0, 0))                   'House
            oList.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.625, 1, 0, 0))                                     'Shapes
            oList.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.625, 1, 0, 0))                'Shapes
            oList.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))      'Shapes
            oList.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.625, 1, 0, 0))                                     'Shapes
            oList.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.625, 1, 0, 0))                                     'Shapes

            'Return the listr
            Return oList
        Catch ex As Exception
            'Return em list
            Return New List(Of BrickMouldEnum)
        End Try
    End Function
    Private Sub SetBrickmouldDimension_slidingDoor_performQAAdjustments(ByVal ow As Window _
        , ByVal SelectedBM As BrickMouldEnum _
        , ByVal ConfigurationDimensions As PointF)
        Try
            Dim qFRAME__BMWIDTH As Question = GetQuestion(ow, qgFRAME, qFRAME__BRICKMOULD_WIDTH_CUT)
            Dim qFRAME__BMHEIGHT As Question = GetQuestion(ow, qgFRAME, qFRAME__BRICKMOULD_HEIGHT_CUT)
            qFRAME__BMWIDTH.Locked = True
            qFRAME__BMHEIGHT.Locked = True

            'VDP 10865. We need to check for 2023 season here.
            Dim bIs2023 As Boolean = isThisASlider2023(ow)

            ' The per-window 2023 check decides the formula here, independent of which table the
            ' caller picked.
            If Not bIs2023 Then

                ' The name is compared with an uppercase prefix, in the same way as the Case
                ' labels further down.
                If SelectedBM.Name.StartsWith("PVC BRICKMOULD") Then
                    Dim FrameThickness As Single = GetAnswerFloatValue(ow, qgFRAME, qFRAME__JAMB_THICKNESS)
                    ' Series 18 forces the thickness to 1.25, which makes the correction term
                    ' below zero whatever the jamb answer is.
                    If ow.SeriesID = 18 Then FrameThickness = CSng(1.25)
                    If FrameThickness < 0 Then
                        Throw New Exception("ERROR: Could not get the frame thickness to calculate the brickmould tip-to-tip width.")
                    End If
                    ' For example, X=72, WidthAddon 1.625 and thickness 1.5 give 72 + 1.625 - 0.5
                    ' = 73.125.
                    qFRAME__BMWIDTH.CurrentFloatValue = CSng(ConfigurationDimensions.X + SelectedBM.WidthAddon - ((FrameThickness - 1.25) * 2))
                Else
                    qFRAME__BMWIDTH.CurrentFloatValue = CSng(ConfigurationDimensions.X + SelectedBM.WidthAddon)
                End If
                qFRAME__BMHEIGHT.CurrentFloatValue = CSng(ConfigurationDimensions.Y + SelectedBM.HeightAddon)
            Else

                'Pulled from 2023 SHEET
                qFRAME__BMWIDTH.CurrentFloatValue = CSng(ConfigurationDimensions.X + SelectedBM.WidthAddon)

                ' All three branches compute the same Y - HeightAddon. Y=80 with HeightAddon -0.5
                ' gives 80.5, and with 1.0625 it gives 78.9375.
                Select Case (SelectedBM.Name)

                    ' The labels are upper-cased literals, so a Name in any other case falls to
                    ' Case Else, which gives the same result.
                    Case ("2"" Wood Brickmould".ToUpper),
                         ("PVC Capped Wood Brickmould, Ext Sill 2""".ToUpper)
                        qFRAME__BMHEIGHT.CurrentFloatValue = CSng(ConfigurationDimensions.Y - SelectedBM.HeightAddon)

                    Case "PVC Brickmould, Ext Sill 1 1/4""".ToUpper,
                         "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""".ToUpper,
                         "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""".ToUpper
                        'OpeningHt – 0.0” 
                        qFRAME__BMHEIGHT.CurrentFloatValue = CSng(ConfigurationDimensions.Y - SelectedBM.HeightAddon)
                    Case Else
                        qFRAME__BMHEIGHT.CurrentFloatValue = CSng(ConfigurationDimensions.Y - SelectedBM.HeightAddon)
                End Select

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Turns the difference between the current jamb depth and the base sill depth into a
    ''' cut-length addon along a 6 degree sill. The addon is negative when the jamb is shallower,
    ''' positive when it is deeper and zero when they are equal. With no As clause the Single is
    ''' returned as Object, and with no Try, RoundToFraction errors reach the caller.
    ''' </summary>
    Private Function Perform_BM_Cutlenght_Adjustment_With_Sill_Slope(ByVal CurrentJambDepth As Single, ByVal BaseSillDepth As Single)

        Dim cutbm_Addon_For_SillSlope As Single = 0

        ' The variable holds tan(6°), about 0.105: the drop per unit of depth, not an angle.
        Dim RadianAngleForSillSlopeInDegree As Double = Tan(0.10471975511965978) '6 degrees
        Dim ChangeInSillDepth As Single
        If CurrentJambDepth <= BaseSillDepth Then
            ChangeInSillDepth = BaseSillDepth - CurrentJambDepth
            If ChangeInSillDepth > 0 Then
                ' For example, base 4.5 and jamb 2.5 give a difference of 2, so 2 × 0.105 ≈ 0.21
                ' is rounded with a 0.0625 step and then negated.
                cutbm_Addon_For_SillSlope = -CSng(RoundToFraction((RadianAngleForSillSlopeInDegree * ChangeInSillDepth), 0.0625, 1))
            End If
        Else
            ChangeInSillDepth = CurrentJambDepth - BaseSillDepth
            If ChangeInSillDepth > 0 Then
                ' Mirrors the negative branch, so base 4.5 and jamb 6.5 give the same rounded 0.21
                ' with a positive sign.
                cutbm_Addon_For_SillSlope = CSng(RoundToFraction((RadianAngleForSillSlopeInDegree * ChangeInSillDepth), 0.0625, 1))
            End If
        End If
        Return cutbm_Addon_For_SillSlope
    End Function
    ''' <summary>
    ''' A Fatal stop is set on the grille type question only when GAI is 10 and qtyofgrilleapp
    ''' exceeds 1. On the pattern question it is set only when GPI is 100 and qtyofgrillepattern
    ''' exceeds 1. Any other value clears the stop to None.
    ''' </summary>
    Private Sub StopGrillUnanswered(ByVal ow As Window, ByVal qtyofgrilleapp As Integer, ByVal qtyofgrillepattern As Integer)
        Try
            ' A missing Grilleapp leaves the type question's stop type unchanged. If
            ' GrilleQuestionGroup is missing, the error is swallowed and the pattern check below
            ' is skipped as well.
            If Not ow.Grilleapp Is Nothing Then
                If ow.Grilleapp.GAI = 10 Then
                    If qtyofgrilleapp > 1 Then
                        ow.GrilleQuestionGroup.GrilleTypeQuestion.StopType = StopTypeEnum.Fatal
                    Else
                        ow.GrilleQuestionGroup.GrilleTypeQuestion.StopType = StopTypeEnum.None
                    End If
                Else
                    ow.GrilleQuestionGroup.GrilleTypeQuestion.StopType = StopTypeEnum.None
                End If
            End If

            ' This check runs independently of the grille-app result, so the two stop types can
            ' differ.
            If Not ow.Grillepattern Is Nothing Then
                If ow.Grillepattern.GPI = 100 Then
                    If qtyofgrillepattern > 1 Then
                        ow.GrilleQuestionGroup.GrillePatternQuestion.StopType = StopTypeEnum.Fatal
                    Else
                        ow.GrilleQuestionGroup.GrillePatternQuestion.StopType = StopTypeEnum.None
                    End If
                Else
                    ow.GrilleQuestionGroup.GrillePatternQuestion.StopType = StopTypeEnum.None
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
