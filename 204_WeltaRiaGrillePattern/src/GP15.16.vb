Option Strict Off
Option Explicit On

Imports WeltaRia.Window
Partial Public Class GP15
    Inherits clsGrillePattern

    ''' <summary>
    ''' Returns the joinery settings for oGlass with every option its shape does not support
    ''' replaced by a supported fallback. Callers must use the returned value.
    ''' </summary>
    Private Function GetJoineryTypeForPattern(ByVal oGlass As Glass) As JoineryInfo
        Dim JoineryI As JoineryInfo
        Dim oAnswer As Answer
        Dim SpecifyFieldQuestion As Question
        Dim QuestionField As Question
        JoineryI.APOx = -999 'AMAF
        JoineryI.InternalGrilles.BarThickness = -99

        JoineryI = GetJoineryType(oGlass)

        If JoineryI.APOx < -99 Then
            JoineryI.APOx = JoineryI.APO
        End If


        JoineryI.SPOx = -999
        ' A value below -99 counts as unset and falls back to SPO.
        If JoineryI.SPOx < -99 Then
            JoineryI.SPOx = JoineryI.SPO
        End If

        JoineryI.Radius_Center_Point_Offset_Y = -999
        ' A value below -99 counts as unset and falls back to Radius_Center_Point_Offset.
        If JoineryI.Radius_Center_Point_Offset_Y < -99 Then
            JoineryI.Radius_Center_Point_Offset_Y = JoineryI.Radius_Center_Point_Offset
        End If

        '********************************************************************************************
        If JoineryI.PatternTypeInfo = PatternType.Prairie Then
            ' Prairie is kept only on full circle and trapezoid DLOs; every other shape falls back
            ' to Sunburst.
            Select Case oGlass.GlassShape
                Case WindowTypes.E_FULL_CIRCLE_DLO ' Added for 98902 - Hub and Dart NOT allowed on 6 or 9 o'clock DLO's
                Case WindowTypes.P_TRAPEZIOD_DLO 'Hub & Dart not allowed on 6 or 9 o'clock rec DLO's
                Case Else
                    JoineryI.PatternTypeInfo = PatternType.Sunburst
            End Select
        ElseIf JoineryI.PatternTypeInfo = PatternType.Ladder Then
            ' Ladder is kept only on full circle and arch DLOs; other shapes fall back to
            ' Sunburst.
            Select Case oGlass.GlassShape '70302
                Case WindowTypes.E_FULL_CIRCLE_DLO, WindowTypes.K_ARCH_DLO
                Case Else
                    JoineryI.PatternTypeInfo = PatternType.Sunburst
            End Select
        End If

        ' EqualArchOnArc is kept only for the elliptical eyebrow; other shapes use
        ' EqualArchLengths.
        If JoineryI.SpokeAngleType = SpokeAngleType.EqualArchOnArc Then
            Select Case oGlass.GlassShape
                Case WindowTypes.G_ELLIPTICAL_EYEBROW_DLO
                Case Else
                    JoineryI.SpokeAngleType = SpokeAngleType.EqualArchLengths
            End Select
        End If

        '*** Arrayed Notching options, only good for certain shapes, otherwise override and set to Standard - 9/7/2004
        Select Case JoineryI.SpokeJoinery
            ' Arrayed_From_Sill is kept only for the shapes listed; others fall back to Array.
            Case SpokeJoinery.Arrayed_From_Sill
                Select Case oGlass.GlassShape
                    Case WindowTypes.H_HALF_CIRCLE_DLO, WindowTypes.K_ARCH_DLO, WindowTypes.O_LEFT_QUARTER_CIRCLE_DLO, WindowTypes.R_RIGHT_QUARTER_ARCH_DLO, WindowTypes.U_LEFT_QUARTER_ARCH_DLO, WindowTypes.V_HALF_ARCH_DLO
                    Case Else
                        JoineryI.SpokeJoinery = SpokeJoinery.Array
                End Select
            ' Arrayed_From_Inside_Hub is kept only for segment arch and elliptical eyebrow; others
            ' fall back to StandardSpoke.
            Case SpokeJoinery.Arrayed_From_Inside_Hub
                Select Case oGlass.GlassShape 'This would have to change if you allowed Static hub options on more shapes.
                    Case WindowTypes.Q_SEGMENT_ARCH_DLO, WindowTypes.G_ELLIPTICAL_EYEBROW_DLO
                    Case Else
                        JoineryI.SpokeJoinery = SpokeJoinery.StandardSpoke
                End Select
        End Select
        ' This runs after the spoke joinery fallbacks above, so the order matters. A stem width
        ' survives only when the final joinery is StandardSpoke on one of the listed shapes; any
        ' other combination resets it to 0.
        If JoineryI.SpokeJoineryStemWidth <> 0 Then
            'Check to see if Arrayed Stem option is selected but not a valid shape.
            Select Case JoineryI.SpokeJoinery
                Case SpokeJoinery.StandardSpoke
                    Select Case oGlass.GlassShape
                        Case WindowTypes.D_HALF_CIRCLE_DLO, WindowTypes.E_FULL_CIRCLE_DLO, WindowTypes.N_RIGHT_QUARTER_CIRCLE_DLO, WindowTypes.Q_SEGMENT_ARCH_DLO, WindowTypes.G_ELLIPTICAL_EYEBROW_DLO, WindowTypes.S_LEFT_OCTAGON_EYEBROW, WindowTypes.T_RIGHT_OCTAGON_EYEBROW, WindowTypes.W_OVAL_DLO
                        Case Else
                            JoineryI.SpokeJoineryStemWidth = 0
                    End Select
                Case Else
                    JoineryI.SpokeJoineryStemWidth = 0
            End Select

        End If

        ' StandardsOnly becomes Always when the division type text contains "Custom", and
        ' NoHubSpecify otherwise.
        If JoineryI.SpecifyHubWidth = SpecifyHubOptions.StandardsOnly Then
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Custom") > 0 Then
                JoineryI.SpecifyHubWidth = SpecifyHubOptions.Always
            Else
                JoineryI.SpecifyHubWidth = SpecifyHubOptions.NoHubSpecify
            End If

        End If

        'If specify is on but the number of radius bars is < the spacing values specified then don't call the question.
        'if we don't ahve any values set then don't call the question
        'HubWidthSpecifyValues
        'Added, and modified 2005-05-11
        If JoineryI.SpecifyHubWidth = SpecifyHubOptions.Always Or JoineryI.SpecifyHubWidth = SpecifyHubOptions.StandardsOnly Then
            ' Hub width specify stays on only for a half circle DLO that has values and no more
            ' radius bars than values. For example, 4 values with 5 radius bars gives
            ' NoHubSpecify, and no values at all also gives NoHubSpecify.
            Select Case True
                Case (Not JoineryI.HubWidthSpecifyValues Is Nothing) 'We have values
                    If oGlass.Questions("Number of Radius Bars").CurrentFloatValue <= JoineryI.HubWidthSpecifyValues.Length Then
                        Select Case oGlass.GlassShape
                            Case WindowTypes.D_HALF_CIRCLE_DLO
                            Case Else
                                JoineryI.SpecifyHubWidth = SpecifyHubOptions.NoHubSpecify
                        End Select
                    Else 'too many bars for the values specified.
                        JoineryI.SpecifyHubWidth = SpecifyHubOptions.NoHubSpecify
                    End If
                Case Else
                    JoineryI.SpecifyHubWidth = SpecifyHubOptions.NoHubSpecify
            End Select
        End If 'Handles the changes required by Standards Only option.

        'Need to check that the activity is on and that we have a possitive values per sides and radius.
        'Changed 2005-09-01 95534 If we do not have valid values reset height and width so we get the default.
        'Changed 2005-09-01 95534 If we do not have valid values reset height and width so we get the default.
        If JoineryI.SolidhubSettings.SolidHubValid Then
            ' Non positive sizes default to one eighth of the window. For example, a window 48
            ' high gives a hub height of 6; the radius defaults use width and the major radius
            ' uses height.
            If JoineryI.SolidhubSettings.SolidHubHeight <= 0 Then
                JoineryI.SolidhubSettings.SolidHubHeight = window.Height / 8
            End If
            If JoineryI.SolidhubSettings.SolidHubMjrRadius <= 0 Then
                JoineryI.SolidhubSettings.SolidHubMjrRadius = window.Height / 8
            End If
            If JoineryI.SolidhubSettings.SolidHubWidth <= 0 Then
                JoineryI.SolidhubSettings.SolidHubWidth = window.Width / 8
            End If
            If JoineryI.SolidhubSettings.SolidHubRadius <= 0 Then
                JoineryI.SolidhubSettings.SolidHubRadius = window.Width / 8
            End If
            'added 09/29/2006 
            If JoineryI.SolidhubSettings.MultiRadiusValid Then
                QuestionField = oGlass.Questions("Solid Hub Radius")
                If Not IsNothing(QuestionField) AndAlso Not IsNothing(QuestionField.CurrentAnswer) AndAlso _
                    QuestionField.CurrentAnswer.Visible AndAlso QuestionField.CurrentAnswer.FloatValue > 0 Then
                    JoineryI.SolidhubSettings.SolidHubRadius = QuestionField.CurrentAnswer.FloatValue
                End If
            End If
        End If
        If Not DebugMode Then
            JoineryI.TESTINGCustomSpecify = False
        End If

        ' Copies display names and visibility by BackendName from "Custom Specify Type" answers
        ' onto "Lower Rectangle Specify Type". Answers with no match are skipped, and both
        ' questions must exist on the glass.
        SpecifyFieldQuestion = oGlass.Questions("Lower Rectangle Specify Type")
        For Each oAnswer In oGlass.Questions("Custom Specify Type").Answers
            If Not SpecifyFieldQuestion.Answers(oAnswer.BackendName) Is Nothing Then
                SpecifyFieldQuestion.Answers(oAnswer.BackendName).DisplayName = oAnswer.DisplayName
                SpecifyFieldQuestion.Answers(oAnswer.BackendName).Visible = oAnswer.Visible
            End If
        Next

        Select Case oGlass.GlassShape
            Case WindowTypes.D_HALF_CIRCLE_DLO, WindowTypes.H_HALF_CIRCLE_DLO
            Case Else
                JoineryI.SmallOpenHubRadius = -1
        End Select
        ' The minimum leg height is never allowed below the application bar thickness.
        If JoineryI.LowerRectangleMinimumDLOLegHeight < Grilleapp.BarThickness Then JoineryI.LowerRectangleMinimumDLOLegHeight = Grilleapp.BarThickness
        'Added newly 6/3/2010
        'Handles the new copingoffset members of the Interior and Exterior Grills
        If (CBool(JoineryI.InteriorGrilles.CopingOffset <> 0) And (JoineryI.InteriorGrilles.CopingOffsetHead = 0) And (JoineryI.InteriorGrilles.CopingOffsetSill = 0) And (JoineryI.InteriorGrilles.CopingOffsetSide = 0)) Then
            JoineryI.InteriorGrilles.CopingOffsetHead = JoineryI.InteriorGrilles.CopingOffset
            JoineryI.InteriorGrilles.CopingOffsetSill = JoineryI.InteriorGrilles.CopingOffset
            JoineryI.InteriorGrilles.CopingOffsetSide = JoineryI.InteriorGrilles.CopingOffset
        End If
        ' A non positive bar thickness falls back to the application default.
        If JoineryI.InteriorGrilles.BarThickness <= 0 Then JoineryI.InteriorGrilles.BarThickness = Grilleapp.BarThickness

        If (CBool(JoineryI.ExteriorGrilles.CopingOffset <> 0) And (JoineryI.ExteriorGrilles.CopingOffsetHead = 0) And (JoineryI.ExteriorGrilles.CopingOffsetSill = 0) And (JoineryI.ExteriorGrilles.CopingOffsetSide = 0)) Then
            JoineryI.ExteriorGrilles.CopingOffsetHead = JoineryI.ExteriorGrilles.CopingOffset
            JoineryI.ExteriorGrilles.CopingOffsetSill = JoineryI.ExteriorGrilles.CopingOffset
            JoineryI.ExteriorGrilles.CopingOffsetSide = JoineryI.ExteriorGrilles.CopingOffset
        End If
        If JoineryI.ExteriorGrilles.BarThickness <= 0 Then JoineryI.ExteriorGrilles.BarThickness = Grilleapp.BarThickness

        ' FollowMinorRadCenterYonSprLine never survives this step: False maps to RotatedPlyCurve
        ' and True maps to Standard.
        If JoineryI.EllipticalCalculationMethod = EllipticalCalculationOptions.FollowMinorRadCenterYonSprLine Then
            If JoineryI.MinorRadCenterYonSprLine = False Then
                JoineryI.EllipticalCalculationMethod = EllipticalCalculationOptions.RotatedPlyCurve
            Else
                JoineryI.EllipticalCalculationMethod = EllipticalCalculationOptions.Standard
            End If
        End If
        ' This tests the window type, not the glass shape.
        If JoineryI.EllipticalCalculationMethod = EllipticalCalculationOptions.Proportion_from_Frame Then
            Select Case window.WindowType
                Case WindowTypes.G_ELLIPTICAL_EYEBROW_DLO
                Case Else
                    JoineryI.EllipticalCalculationMethod = EllipticalCalculationOptions.Standard
            End Select
        End If

        '*** Scallop DrawToCutLenght - Added 2006-6-9 *** start
        If JoineryI.ScallopJoinery.ScallopStruct.DrawToCutLength = True AndAlso JoineryI.ScallopJoinery.ScallopStruct.CopingOffset <> 0 AndAlso (JoineryI.ScallopJoinery.ScallopStruct.CopingOffsetHead = 0 And JoineryI.ScallopJoinery.ScallopStruct.CopingOffsetSide = 0 And JoineryI.ScallopJoinery.ScallopStruct.CopingOffsetSill = 0) Then
            JoineryI.ScallopJoinery.ScallopStruct.CopingOffsetHead = JoineryI.ScallopJoinery.ScallopStruct.CopingOffset
            JoineryI.ScallopJoinery.ScallopStruct.CopingOffsetSide = JoineryI.ScallopJoinery.ScallopStruct.CopingOffset
            JoineryI.ScallopJoinery.ScallopStruct.CopingOffsetSill = JoineryI.ScallopJoinery.ScallopStruct.CopingOffset
        End If
        '*** Scallop DrawToCutLenght - REAL-150 *** end

        SyncLayerSettings(JoineryI)
        Return JoineryI
    End Function

    ''' <summary>
    ''' The glass's own shape takes precedence, and the window type is used only when the glass has
    ''' NoType. Callers that omit Facing get no facing back.
    ''' </summary>
    Private Sub GetGlassShape(ByVal oGlass As Glass, ByRef Shape As WindowTypes, Optional ByRef Facing As FacingTypes = FacingTypes.Center)
        If oGlass.GlassShape = WindowTypes.NoType Then
            Shape = window.WindowType
        Else
            Shape = oGlass.GlassShape
        End If 'OK This is a problem. We need to let the glasses pick custom shapes, Else use the Window Shape

        If Shape = WindowTypes.A_RECTANGLE Then
            If Not oGlass.Questions("Rectangle Shape Type") Is Nothing Then
                If Not oGlass.Questions("Rectangle Shape Type").CurrentAnswer Is Nothing Then
                    ' The answer's float value holds a WindowTypes value; CInt rounds it to a
                    ' whole number before it is used as the shape.
                    Shape = CInt(oGlass.Questions("Rectangle Shape Type").CurrentAnswer.FloatValue)
                End If
            End If
        End If

        ' Only K_ARCH_DLO is remapped to a half circle here. The other listed cases have empty
        ' bodies, and Visual Basic cases do not fall through, so those shapes stay as they are.
        If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "No" Then
            Select Case Shape
                Case WindowTypes.S_LEFT_OCTAGON_EYEBROW
                Case WindowTypes.N_RIGHT_QUARTER_CIRCLE_DLO
                Case WindowTypes.W_OVAL_DLO
                Case WindowTypes.E_FULL_CIRCLE_DLO
                Case WindowTypes.V_HALF_ARCH_DLO
                Case WindowTypes.O_LEFT_QUARTER_CIRCLE_DLO
                Case WindowTypes.K_ARCH_DLO
                    Shape = WindowTypes.H_HALF_CIRCLE_DLO
                Case Else
            End Select
        End If

        'Determine the Facing of the Glass
        Select Case Shape
            Case WindowTypes.C_QUARTER_CIRCLE_DLO, WindowTypes.J_TRAPEZOID_DLO, WindowTypes.L_FULL_OCTAGON_EYEBROW, WindowTypes.M_HALF_OCTAGON_EYEBROW, WindowTypes.B_QUARTER_CIRCLE_EYEBROW, WindowTypes.H_HALF_CIRCLE_DLO, WindowTypes.K_ARCH_DLO, WindowTypes.O_LEFT_QUARTER_CIRCLE_DLO, WindowTypes.R_RIGHT_QUARTER_ARCH_DLO, WindowTypes.U_LEFT_QUARTER_ARCH_DLO, WindowTypes.V_HALF_ARCH_DLO, WindowTypes.Y_GOTHIC_ARCH_DLO, WindowTypes.Z_PENTAGON_DLO, WindowTypes.AA_HEXAGON_DLO, WindowTypes.AB_TRIANGLE_DLO
                ' When the window facing is Center, the side is chosen by where the glass starts.
                ' For example, with a window StartX of 0 and width 60, a glass at StartX 30 is not
                ' less than 30, so it faces Right.
                If (window.Facing = FacingTypes.Center) Then ' this is used for multiple grilles on an eyebrow. Facing type not known for eyebrows.
                    If oGlass.StartX < window.StartX + window.Width / 2 Then
                        Facing = FacingTypes.Left
                    Else
                        Facing = FacingTypes.Right
                    End If
                Else
                    Facing = window.Facing
                End If

            Case Else
                Facing = FacingTypes.Center
        End Select
    End Sub

    ''' <summary>
    ''' Appends one line; any I/O failure is ignored.
    ''' </summary>
    Private Sub WriteText(ByVal text As String)
        Try
            Dim sw As New System.IO.StreamWriter("c:\test\DLOSize.txt", True)
            sw.WriteLine(text)
            sw.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the first of each group of values within sTol, in their original order. Each value is
    ''' compared against the kept values, not its neighbours. For example, {0, 0.0008, 0.0016} gives
    ''' {0, 0.0016}. sArray must not be Nothing, and a zero length array comes back as Nothing.
    ''' </summary>
    Private Sub RemoveDuplicates(ByRef sArray() As System.Single, Optional ByVal sTol As System.Single = 0.001)
        'Remove duplicate numbers in passed in Array

        Dim bMatch As Boolean
        Dim i, j As Integer
        Dim tmpArray() As System.Single

        For i = 0 To UBound(sArray)
            If tmpArray Is Nothing Then
                ReDim tmpArray(0)
                tmpArray(0) = sArray(i)
            Else
                bMatch = False
                For j = 0 To UBound(tmpArray)
                    If System.Math.Abs(sArray(i) - tmpArray(j)) < sTol Then
                        bMatch = True
                        Exit For
                    End If
                Next
                If bMatch Then
                Else
                    ReDim Preserve tmpArray(UBound(tmpArray) + 1)
                    tmpArray(UBound(tmpArray)) = sArray(i)
                End If
            End If
        Next
        sArray = tmpArray
    End Sub

    ''' <summary>
    ''' Returns a position label for oglass within FullGlassList. The reordered list is assigned
    ''' only to the local parameter, so the caller's variable still refers to its own list.
    ''' </summary>
    Private Function GetGlassDescription(ByVal oglass As Glass, ByVal FullGlassList As GlassList, ByVal oWindow As AWindow, ByRef Joinery As JoineryInfo) As String
        'Sets up glass description

        Dim UglassIndex As Integer = 1
        Dim oListGlass As Glass
        If Joinery.ReorderGlass = True Then
            FullGlassList = ReorderGlass(FullGlassList, True)
        End If

        ' UglassIndex is the 1 based position of oglass; if oglass is not in the list it ends as
        ' Count + 1.
        For Each oListGlass In FullGlassList
            If GlassCompare(oglass, oListGlass) = True Then
                Exit For
            Else
                UglassIndex = UglassIndex + 1
            End If
        Next oListGlass

        ' Labels depend on list order and on Y growing upward. For example, pane 0 at StartY 0
        ' with height 20 has its middle at 10, and 10 < 24 (pane 1's StartY) makes pane 0 Lower.
        ' Panes that overlap both ways get Nothing.
        Select Case FullGlassList.Count
            ' A single glass gets no label, and Nothing is returned.
            Case 1
                'We have a single glass - exit
                Exit Function
            Case 2
                'We have Two glasses in the list
                If FullGlassList(0).DOStartY + FullGlassList(0).DOHeight / 2 < FullGlassList(1).DOStartY Then
                    'Upper and lower
                    If GlassCompare(oglass, FullGlassList(0)) = True Then
                        'Lower
                        Return "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                        Return "Upper"
                    End If
                ElseIf FullGlassList(1).DOStartY + FullGlassList(1).DOHeight / 2 < FullGlassList(0).DOStartY Then
                    'Upper and lower
                    If GlassCompare(oglass, FullGlassList(1)) = True Then
                        'Lower
                        Return "Lower"

                    ElseIf GlassCompare(oglass, FullGlassList(0)) = True Then
                        Return "Upper"
                    End If
                ElseIf FullGlassList(0).DOStartX + FullGlassList(0).DOWidth / 2 < FullGlassList(1).DOStartX Then
                    If GlassCompare(oglass, FullGlassList(0)) = True Then
                        Return "Left"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                        Return "Right"
                    End If
                ElseIf FullGlassList(1).DOStartX + FullGlassList(1).DOWidth / 2 < FullGlassList(0).DOStartX Then
                    If GlassCompare(oglass, FullGlassList(1)) = True Then
                        Return "Left"
                    ElseIf GlassCompare(oglass, FullGlassList(0)) = True Then
                        Return "Right"
                    End If
                End If
            ' Orientation is judged from the first two panes only, with vertical separation
            ' checked first. The labels then follow list position, so a stack must already run
            ' from bottom to top; a row listed right to left has Left and Right swapped.
            Case 3
                Dim bHorz As Boolean = False
                Dim bRevHorz As Boolean = False
                If FullGlassList(0).DOStartY + FullGlassList(0).DOHeight / 2 < FullGlassList(1).DOStartY Then
                ElseIf FullGlassList(1).DOStartY + FullGlassList(1).DOHeight / 2 < FullGlassList(0).DOStartY Then
                ElseIf FullGlassList(0).DOStartX + FullGlassList(0).DOWidth / 2 < FullGlassList(1).DOStartX Then
                    bHorz = True
                ElseIf FullGlassList(1).DOStartX + FullGlassList(1).DOWidth / 2 < FullGlassList(0).DOStartX Then
                    bHorz = True
                    bRevHorz = True
                End If


                If bHorz = True Then
                    If GlassCompare(oglass, FullGlassList(0)) = True Then
                        Return IIf(bRevHorz, "Right", "Left")
                    ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                        Return "Center"
                    ElseIf GlassCompare(oglass, FullGlassList(2)) = True Then
                        Return IIf(bRevHorz, "Left", "Right")
                    End If
                Else
                    If GlassCompare(oglass, FullGlassList(0)) = True Then
                        Return "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                        Return "Center"
                    ElseIf GlassCompare(oglass, FullGlassList(2)) = True Then
                        Return "Upper"
                    End If
                End If
            ' With four panes the labels come purely from list position; coordinates are not
            ' checked.
            Case 4
                'We have 4 glasses. We will just order them.
                If GlassCompare(oglass, FullGlassList(0)) = True Then
                    Return "Left"
                ElseIf GlassCompare(oglass, FullGlassList(1)) = True Then
                    Return "Left Center"
                ElseIf GlassCompare(oglass, FullGlassList(2)) = True Then
                    Return "Right Center"
                ElseIf GlassCompare(oglass, FullGlassList(3)) = True Then
                    Return "Right"
                End If
            ' Five or more panes are numbered from 1 in list order. An empty list gives "DLO 1".
            Case Else
                Return "DLO " & UglassIndex
        End Select

    End Function

    Private Sub SetGlassQuestionDescriptions(ByVal oGlass As Glass, ByVal GlassDescription As String, ByVal qVisible As Boolean)
        'Add retrieve each question and set its display name
        Dim tempstr As String
        Dim QuestionsArray() As String = (Split("Grille Division Type,Number Wide,Number High,Lower Rectangle Pattern,Number of Spokes,Number of Radius Bars", ","))
        Dim QuestionsArrayVisibleFalse() As String = Split("Grille Division Type,Number Wide,Number High", ",")
        Dim oQuestion As WeltaRia.Question
        Dim QuestionName As String

        If Len(GlassDescription) > 0 Then
            GlassDescription = GlassDescription.Trim()
            GlassDescription = GlassDescription & " "
        End If

        If Len(GlassDescription) > 0 Or qVisible = True Then
            For Each QuestionName In QuestionsArray
                oQuestion = oGlass.Questions(QuestionName)
                If Not IsNothing(oQuestion) Then
                    tempstr = oQuestion.BackendName
                    ' BackendName is used as the base, so repeated calls replace the prefix rather
                    ' than stacking it. An empty description with qVisible True resets the names
                    ' to the bare backend names.
                    oQuestion.DisplayName = GlassDescription & tempstr
                End If
            Next
        End If

        ' Visibility is applied only to the first three questions, and is applied even when no
        ' description is given.
        For Each QuestionName In QuestionsArrayVisibleFalse
            oQuestion = oGlass.Questions(QuestionName)
            If Not IsNothing(oQuestion) Then
                oQuestion.Visible = qVisible
            End If
        Next

    End Sub
    ''' <summary>
    ''' Compares by reference only, so two separate Glass objects with equal values are treated as
    ''' different glasses.
    ''' </summary>
    Private Function GlassCompare(ByVal Glass1 As Glass, ByVal Glass2 As Glass) As Boolean
        'All we want to do here is compare two glasses and dee if they are the same

        Dim rtrnVal As Boolean = False
        If Glass1 Is Glass2 Then
            rtrnVal = True
        End If
        Return rtrnVal
    End Function

    ''' <summary>
    ''' Straight line distance; for example, (0,0) to (3,4) gives 5.
    ''' </summary>
    Private Function FindDistanceBetweenPoints(ByVal point1 As Point, ByVal point2 As Point) As Single
        Dim dDistance As Single
        Dim dPoint1X, dPoint2X As Single
        Dim dPoint1Y, dPoint2Y As Single
        Dim dChangeX As Single
        Dim dChangeY As Single

        dPoint1X = point1.X
        dPoint2X = point2.X
        dPoint1Y = point1.Y
        dPoint2Y = point2.Y

        dChangeX = System.Math.Abs(dPoint1X - dPoint2X)
        dChangeY = System.Math.Abs(dPoint1Y - dPoint2Y)

        dDistance = CSng(System.Math.Sqrt(System.Math.Pow(dChangeX, 2) + System.Math.Pow(dChangeY, 2)))

        Return dDistance
    End Function

    ''' <summary>
    ''' Point1 is the reference point and Point2 the candidate; the closest point search returns
    ''' Point2.
    ''' </summary>
    Private Function CreateComparePoint(ByVal oPoint1 As Point, ByVal oPoint2 As Point) As ComparePoint
        Dim oComparePoint As ComparePoint

        oComparePoint.Point1 = oPoint1
        oComparePoint.Point2 = oPoint2

        oComparePoint.DistanceBetweenPoints = FindDistanceBetweenPoints(oPoint1, oPoint2)

        'Return created compare point
        Return oComparePoint
    End Function

    ''' <summary>
    ''' The ByRef coordinates are replaced only when True is returned, and are left as passed
    ''' otherwise.
    ''' </summary>
    Private Function SetScallopConnectionPoint(ByRef TempJoinery As JoineryInfo, ByVal oGB As GrilleBar, ByRef ScallopXPoint As Single, ByRef ScallopYPoint As Single) As Boolean
        Dim PointToConnect As Point
        'Get point to connect
        PointToConnect = GetScallopConnectionPoint(TempJoinery, oGB, New Point(ScallopXPoint, ScallopYPoint))
        'If we get a valid point return true and set the scallop values
        If Not IsNothing(PointToConnect) Then
            ScallopXPoint = PointToConnect.X
            ScallopYPoint = PointToConnect.Y
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the candidate edge point nearest to ComparePoint. Candidates come from filleting
    ''' each bar, or each half bar, against every DO segment of the scallop glass. Returns Nothing
    ''' when the scallop structure, the bar or its glass is Nothing, or when no fillet moved an end.
    ''' </summary>
    Private Function GetScallopConnectionPoint(ByRef TempJoinery As JoineryInfo, ByVal oGB As GrilleBar, ByVal ComparePoint As Point) As Point
        'we assume there is only one possible point
        'go thru all the DOSegments and create a line for each bar and then fillet to find the point
        'then compare each intersect point with the first intersect point on the inside if it is the closest point, 
        'use this point as the connecting point
        Dim bFillet1 As Boolean
        Dim bFillet2 As Boolean
        Dim oOSegment, oISegment, oESegment As ISegment
        Dim cArray() As ComparePoint
        Dim oLine, oBar As ISegment
        Dim oOfficialSegLine As LineSegment
        Dim oGlass As Glass
        Dim oScallopStruct As baseGrilleStructure
        Dim oGBList As New GrilleBarList
        Dim oSegLine As LineSegment
        Dim oClosestPoint As Point
        Dim dClosestPointLength As Single
        Dim oGrilleBar As GrilleBar
        Dim dPointX As Single
        Dim dPointY As Single
        Dim oReturnComparePoint As ComparePoint

        oScallopStruct = TempJoinery.ScallopJoinery.ScallopStruct

        If Not IsNothing(oScallopStruct) AndAlso Not IsNothing(oGB) Then
            oGlass = oScallopStruct.Glass

            If Not IsNothing(oGlass) Then
                Select Case oGlass.GlassShape
                    Case WindowTypes.F_FULL_CIRCLE_DLO, WindowTypes.I_HALF_CIRCLE_EYEBROW, WindowTypes.P_TRAPEZIOD_DLO, WindowTypes.X_FULL_ELLIPSE_DLO
                        ' A bar touching the edge at both ends spans the whole round, so it is
                        ' split into two halves, each ending at one end of the original bar. Each
                        ' half can then meet the edge on its own side.
                        If oGB.StartTouch = True And oGB.EndTouch = True Then
                            'Bar is a complete diameter bar for full rounds, so we need to create a temp bar for matching
                            'first half
                            oGrilleBar = New GrilleBar(oGB.GrilleBarType)
                            oGrilleBar.DrawStartX = (oGB.DrawStartX + oGB.DrawEndX) / 2
                            oGrilleBar.DrawStartY = (oGB.DrawStartY + oGB.DrawEndY) / 2
                            oGrilleBar.DrawEndX = oGB.DrawStartX
                            oGrilleBar.DrawEndY = oGB.DrawStartY
                            ' Radial bars and vertical ladders take their start X from the
                            ' original bar, and vertical spokes and horizontal ladders take their
                            ' start Y, so each half keeps the original bar's fixed coordinate.
                            Select Case oGrilleBar.GrilleBarType
                                Case GrilleBarTypes.RadialBar
                                    oGrilleBar.DrawStartX = oGB.DrawStartX
                                Case GrilleBarTypes.VerticalSpoke
                                    oGrilleBar.DrawStartY = oGB.DrawStartY
                                Case Else
                                    'assume ladder is one or the other
                                    If oGB.DrawStartX = oGB.DrawEndX Then
                                        'Vertical Ladder
                                        oGrilleBar.DrawStartX = oGB.DrawStartX
                                    End If
                                    If oGB.DrawStartY = oGB.DrawEndY Then
                                        'Horizontal Ladder
                                        oGrilleBar.DrawStartY = oGB.DrawStartY
                                    End If
                            End Select

                            oGBList.Add(oGrilleBar)

                            'Now second half
                            oGrilleBar = New GrilleBar(oGB.GrilleBarType)
                            oGrilleBar.DrawStartX = (oGB.DrawStartX + oGB.DrawEndX) / 2
                            oGrilleBar.DrawStartY = (oGB.DrawStartY + oGB.DrawEndY) / 2
                            oGrilleBar.DrawEndX = oGB.DrawEndX
                            oGrilleBar.DrawEndY = oGB.DrawEndY
                            Select Case oGrilleBar.GrilleBarType
                                Case GrilleBarTypes.RadialBar
                                    oGrilleBar.DrawStartX = oGB.DrawStartX
                                Case GrilleBarTypes.VerticalSpoke
                                    oGrilleBar.DrawStartY = oGB.DrawStartY
                                Case Else
                                    'assume ladder is one or the other
                                    If oGB.DrawStartX = oGB.DrawEndX Then
                                        'Vertical Ladder
                                        oGrilleBar.DrawStartX = oGB.DrawStartX
                                    End If
                                    If oGB.DrawStartY = oGB.DrawEndY Then
                                        'Horizontal Ladder
                                        oGrilleBar.DrawStartY = oGB.DrawStartY
                                    End If
                            End Select
                            oGBList.Add(oGrilleBar)
                        Else
                            oGBList.Add(oGB)
                        End If
                    Case Else
                        'not a shape with glass that extends across the centerline (center of the circle/full dlo)
                        'so we can just use the passed grille bar normally
                        oGBList.Add(oGB)
                End Select

                For Each oGrilleBar In oGBList
                    If Not IsNothing(oGrilleBar) Then
                        oLine = New LineSegment(oGrilleBar.DrawStartX, oGrilleBar.DrawStartY, oGrilleBar.DrawEndX, oGrilleBar.DrawEndY)
                        oBar = CType(oLine, ISegment).CloneMe
                        oOfficialSegLine = oLine.CloneMe
                    End If

                    ' A fresh line and bar are built for every segment, so one segment's fillet
                    ' result never carries into the next. oOfficialSegLine keeps the unfilleted
                    ' ends for comparison.
                    For Each oOSegment In oGlass.DOSegments
                        If Not IsNothing(oGrilleBar) Then
                            oLine = New LineSegment(oGrilleBar.DrawStartX, oGrilleBar.DrawStartY, oGrilleBar.DrawEndX, oGrilleBar.DrawEndY)
                            oBar = CType(oLine, ISegment).CloneMe
                            oOfficialSegLine = oLine.CloneMe
                        End If

                        oISegment = CType(oOSegment, ISegment).CloneMe

                        oESegment = CType(oOSegment, ISegment).CloneMe

                        ' bFillet1 is always False here, so the block below runs for every
                        ' segment.
                        bFillet1 = False 'We can change this to another test if necessary

                        'Determine if grille is in the glass
                        If bFillet1 = False Then

                            'if we have any matching intersect reguardless of which is the outside or inside segment we need to
                            'create an array of the lines and get the smallest length


                            Fillet(oLine, oISegment, True)

                            oSegLine = oLine

                            bFillet2 = True

                            'If the start and end point of the rec line is the same as the start and end point of the intersect line
                            'we don't need to create a point out of them
                            If oOfficialSegLine.StartX <> oSegLine.StartX Or oOfficialSegLine.StartY <> oSegLine.StartY Then
                                dPointX = oSegLine.StartX
                                dPointY = oSegLine.StartY
                                oClosestPoint = New Point(dPointX, dPointY)
                                If IsNothing(cArray) Then
                                    ReDim cArray(0)
                                Else
                                    ReDim Preserve cArray(UBound(cArray) + 1)
                                End If

                                cArray(UBound(cArray)) = CreateComparePoint(ComparePoint, oClosestPoint)
                            End If

                            If oOfficialSegLine.EndX <> oSegLine.EndX Or oOfficialSegLine.EndY <> oSegLine.EndY Then
                                dPointX = oSegLine.EndX
                                dPointY = oSegLine.EndY
                                oClosestPoint = New Point(dPointX, dPointY)
                                If IsNothing(cArray) Then
                                    ReDim cArray(0)
                                Else
                                    ReDim Preserve cArray(UBound(cArray) + 1)
                                End If

                                cArray(UBound(cArray)) = CreateComparePoint(ComparePoint, oClosestPoint)
                            End If

                            'Do the fillet
                            Fillet(oESegment, oBar, True)

                            oSegLine = oBar


                            bFillet2 = True


                            'If the start and end point of the rec line is the same as the start and end point of the intersect line
                            'we don't need to create a point out of them
                            If oOfficialSegLine.StartX <> oSegLine.StartX Or oOfficialSegLine.StartY <> oSegLine.StartY Then
                                dPointX = oSegLine.StartX
                                dPointY = oSegLine.StartY
                                oClosestPoint = New Point(dPointX, dPointY)

                                If IsNothing(cArray) Then
                                    ReDim cArray(0)
                                Else
                                    ReDim Preserve cArray(UBound(cArray) + 1)
                                End If

                                cArray(UBound(cArray)) = CreateComparePoint(ComparePoint, oClosestPoint)
                            End If

                            If oOfficialSegLine.EndX <> oSegLine.EndX Or oOfficialSegLine.EndY <> oSegLine.EndY Then
                                dPointX = oSegLine.EndX
                                dPointY = oSegLine.EndY
                                oClosestPoint = New Point(dPointX, dPointY)
                                If IsNothing(cArray) Then
                                    ReDim cArray(0)
                                Else
                                    ReDim Preserve cArray(UBound(cArray) + 1)
                                End If

                                cArray(UBound(cArray)) = CreateComparePoint(ComparePoint, oClosestPoint)
                            End If


                        End If
                    Next oOSegment
                Next
            End If
        End If

        'Now let's figure out the closest point and use that
        oClosestPoint = Nothing
        ' Candidates farther than 999999 from ComparePoint are ignored. On equal distances the
        ' first candidate found wins, because the test is strictly less than.
        dClosestPointLength = 999999
        If Not IsNothing(cArray) Then
            For Each oReturnComparePoint In cArray
                'If the total length is smaller than the current smallest length
                If oReturnComparePoint.DistanceBetweenPoints < dClosestPointLength Then
                    'Then we have a new smallest length, set smallest length and closest point
                    dClosestPointLength = oReturnComparePoint.DistanceBetweenPoints
                    oClosestPoint = oReturnComparePoint.Point2
                End If
            Next
        End If
        'Return the point
        GetScallopConnectionPoint = oClosestPoint
        Exit Function

    End Function
    ''' <summary>
    ''' True if any of the interior, exterior or internal grilles has a surround.
    ''' </summary>
    Private Function UnitHasSurround(ByRef JoineryI As JoineryInfo) As Boolean
        'Returns True if any of the grills used has surround = true
        Dim ReturnValue As Boolean

        If JoineryI.InteriorGrilles.SurroundSettings.HasSurround = True Then
            ReturnValue = True
        End If

        If JoineryI.ExteriorGrilles.SurroundSettings.HasSurround = True Then
            ReturnValue = True
        End If

        If JoineryI.InternalGrilles.SurroundSettings.HasSurround = True Then
            ReturnValue = True
        End If

        Return ReturnValue

    End Function

End Class
