Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.PKDataLibrary
Imports WeltaRia
Imports System.Text
Imports System.Math
Imports ZALDETIA.PKTools


Partial Public Class NonCS_BillOfMaterials
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Maps one named setting onto GrilleSetting. Names are matched case-insensitively, and a name
    ''' not listed here is ignored and leaves the settings untouched. SettingName must not be
    ''' Nothing.
    ''' </summary>
    Public Overridable Sub SetGrilleLookupProperties(ByRef GrilleSetting As GrilleBOMLogic.GrilleBOMSettings, ByVal SettingName As String, ByVal SettingValue As String)

        Select Case SettingName.ToUpper
            Case "BAR_WIDTH_4_LENGTH_CALC"
                ' Single.TryParse writes 0 to the target when the text cannot be parsed. A bad
                ' value therefore resets the setting to 0 instead of keeping its previous value.
                ' The same holds for every TryParse below, with False for the Boolean ones.
                ' Parsing uses the current culture.
                Single.TryParse(SettingValue, GrilleSetting.Bar_Width_4_Length_Calc)
            Case "BAR_WIDTH_4_LENGTH_CALC_AT_T_INTERSECTION"
                Single.TryParse(SettingValue, GrilleSetting.Bar_Width_4_Length_Calc_at_T_Intersection)
            Case "BARTHICKNESS"
                Single.TryParse(SettingValue, GrilleSetting.BarThickness)
            Case "COPING_OFFSET.HEAD"
                Single.TryParse(SettingValue, GrilleSetting.Coping_Offset.Head)
            Case "COPING_OFFSET.LEFTSIDE"
                Single.TryParse(SettingValue, GrilleSetting.Coping_Offset.LeftSide)
            Case "COPING_OFFSET.RIGHTSIDE"
                Single.TryParse(SettingValue, GrilleSetting.Coping_Offset.RightSide)
            Case "COPING_OFFSET.SILL"
                Single.TryParse(SettingValue, GrilleSetting.Coping_Offset.Sill)
            Case "COPING_OFFSET_4_SIDES"
                Single.TryParse(SettingValue, GrilleSetting.Coping_Offset.Coping_Offset_4_Sides)
            Case "GLASS_BASED"
                Boolean.TryParse(SettingValue, GrilleSetting.Glass_Based)
            Case "HASGRILLES"
                Boolean.TryParse(SettingValue, GrilleSetting.HasGrilles)
            Case "PARSESETTINGS"
                ' A value that matches none of these names leaves ParseSettings as it was.
                Select Case SettingValue.ToUpper()
                    Case "EXTENDHORIZONTALTHRUVERTICAL"
                        GrilleSetting.ParseSettings = GrilleBOMLogic.ParseSettings.ExtendHorizontalThruVertical
                    Case "EXTENDRADIUSTHRUSPOKES"
                        GrilleSetting.ParseSettings = GrilleBOMLogic.ParseSettings.ExtendRadiusThruSpokes
                    Case "EXTENDVERTICALTHRUHORIZONTAL"
                        GrilleSetting.ParseSettings = GrilleBOMLogic.ParseSettings.ExtendVerticalThruHorizontal
                    Case "PARSEBOTHHORZANDVERTBARS"
                        GrilleSetting.ParseSettings = GrilleBOMLogic.ParseSettings.ParseBothHorzAndVertBars
                    Case "PARSENOBARS"
                        GrilleSetting.ParseSettings = GrilleBOMLogic.ParseSettings.ParseNoBars
                End Select
            Case "RADIUS_STEM_THICKNESS"
                Single.TryParse(SettingValue, GrilleSetting.Radius_Stem_Thickness)
            Case "SPLITBARATWIDECHECKRAIL"
                Dim TempValue As Single
                Single.TryParse(SettingValue, TempValue)
                ' This setting arrives as a number, not as True or False. Any nonzero value gives
                ' True, and 0 or unparseable text gives False. For example "1" and "-2" both mean
                ' True, while "true" means False.
                GrilleSetting.SplitBarAtWideCheckRail = Convert.ToBoolean(TempValue)
            Case "STEM_THICKNESS_T_INTERSECTION"
                Single.TryParse(SettingValue, GrilleSetting.Stem_Thickness_T_Intersection)
            Case "STEM_THICKNESS_X_INTERSECTION"
                Single.TryParse(SettingValue, GrilleSetting.Stem_Thickness_X_Intersection)
            Case "STEM_THICKNESS_X_INTERSECTION_WIDECR"
                Single.TryParse(SettingValue, GrilleSetting.Stem_Thickness_X_Intersection_WideCR)
        End Select

    End Sub
    Public Overridable Sub ReportGrilles(ByVal GrilleSettings As GrilleBOMLogic.GrilleBOMSettings)


    End Sub
    ''' <summary>
    ''' Writes the bars for one grille location into the matching grille assembly. It adds one part
    ''' per buildable bar, then instructions for phantom-bar notch locations, then the surround
    ''' bars. Nothing is written when HasGrilles is False or no matching assembly is found.
    ''' </summary>
    Public Sub ReportGrilleBOM(ByVal grilleSettings As GrilleBOMLogic.GrilleBOMSettings)
        Dim SourceGrilleWindow As AWindow
        Dim SourceGrilleBOM As MultilevelBom
        Dim SourceGrillepart As MultilevelBomPart
        Dim BarTemplatePartType As String
        Dim GrilleNumber As Integer
        Dim GrilleTemplatePartCounter As Dictionary(Of String, Integer)
        Dim EachBar As GrilleBOMLogic.GrilleBarBom

        Dim HorizSB As StringBuilder
        Dim VertSB As StringBuilder

        Dim HorizBSB As StringBuilder
        Dim VertBSB As StringBuilder

        If grilleSettings.HasGrilles = True Then

            'First we get the window that has the Grille BOM
            SourceGrilleWindow = GetGrilleBOMWindow(grilleSettings.SourceWindow, grilleSettings.SourceGlass)

            ' If no window holds the source glass, SourceGrilleBOM stays Nothing and the check
            ' below ends the sub.
            If SourceGrilleWindow IsNot Nothing Then 'This should never be nothing
                'Now we have to get the Grille assembly within that window that contains the Grille Bar Bom information. 
                SourceGrilleBOM = GetGrilleAssemblyFromGrilleWindow(SourceGrilleWindow, grilleSettings.GrilleLocation.ToString)
            End If
            If SourceGrilleBOM Is Nothing Then
                Exit Sub
            End If
            'This would be possible if we have for instance an X intersection and we are looking for the "H Bars" on a "right side back" grille - 
            'Since the "H Bar" doesn't exist we would exit this sub.
            'Now we will report the questions that are in the Grille assembly to our Grille BOM.  This includes questions of type "CommonLogicValues.VisibleInCustomer" 
            'so we can turn any extra information that is not provided by the "NonCS_GrilleBOM" sub programs into Grille BOM instructions.
            ReportGrilleQuestions(SourceGrilleBOM, grilleSettings)

            SourceGrillepart = Nothing
            'This dictionary will simply keep track of the quantities of different parts not their specific lengths, for instance there will be a "1" next to the 
            'Top Vertical Radius, but the length of that part could be shared with the length of the Bottom Vertical Radius because they are the same
            GrilleTemplatePartCounter = New Dictionary(Of String, Integer)(2)
            BarTemplatePartType = ""
            GrilleNumber = 0

            'Now the Bar Continuous is the sum total of each grille result for a specific end result (Horiz over vert, Vert over Horz)
            HorizSB = New StringBuilder(25)
            VertSB = New StringBuilder(25)

            'Now the Bar Baseline is the sum total of part lengths in a row, and the instructions show the continuous builup.
            HorizBSB = New StringBuilder(25)
            VertBSB = New StringBuilder(25)

            GetOverallBarLocationPhantomBars(grilleSettings)

            ' Bars with a GrilleBar are built only when Quantity is above 0. Bars without a
            ' GrilleBar are treated as phantom bars whatever their quantity, and only contribute
            ' notch locations.
            For Each EachBar In grilleSettings.ParsedGrilleBOM 'The values in the GrilleBOMWorkArea.ParsedGrilleBOM List represent the
                'individual lengths in feet at which a bar starts and ends, ie X1,Y1 to X2,Y2.
                'These are calculated where each bar ends when it intersects another bar. If the bars intersect we are defining that intersection
                'as a point where one of the bars ends and another point nearby where the other bar starts, therefor creating a notch.
                'This can be viewed by using the Grille BOM to create a model of the coping and looking at the title block.
                'Additionally it can be looked at by drawing just the Grille Profiles.  Using this plan view you can look in the database
                'for the Grille Profile originally drawn and you can see that each bar (the INFO table), has the multiple bar answers to the 
                'X Co-ordinates and Y Co-ordinates in which indicate a list of points X1,X2,X3 Y1,Y2,Y3 etc with additional points (notches) 
                'because of the intersections.


                If EachBar.Quantity > 0 AndAlso EachBar.GrilleBar IsNot Nothing Then
                    BarTemplatePartType = GetGrilleBarTemplatePartType(EachBar, grilleSettings)

                    If Len(BarTemplatePartType) > 0 Then

                        If GrilleTemplatePartCounter.TryGetValue(BarTemplatePartType, GrilleNumber) = False Then
                            GrilleNumber = 1
                        Else
                            GrilleNumber += 1
                        End If

                        ' Store the incremented count back so the next bar of the same type gets
                        ' the next number.
                        GrilleTemplatePartCounter(BarTemplatePartType) = GrilleNumber

                        'This creates the part in the Grille BOM based on the bar information
                        SourceGrillepart = BuildGrilleBarBOMPart(EachBar)

                        'This will create an instruction out of the "Parsed Notches" that were calculated in the main grille program (NonCS_Grilles)
                        If SourceGrillepart IsNot Nothing Then
                            AddGrilleBOMPartInstruction(SourceGrillepart, EachBar, "Bar Num", GrilleNumber)
                            ' The part joins the assembly only when FindAndSyncTemplatePart
                            ' returns True. Otherwise the instructions built above are dropped
                            ' with it.
                            If FindAndSyncTemplatePart(SourceGrilleBOM, SourceGrillepart, BarTemplatePartType) = True Then
                                'This will add the part touse to the sourceGrilleBOM
                                SourceGrilleBOM.Parts.Add(SourceGrillepart)
                            End If
                        End If
                    End If
                    'This will continue to create all parts for the different styles
                ElseIf EachBar.GrilleBar Is Nothing Then
                    'When this is the case we are dealing with phantom bars - which are not buildable, we are simply displaying the notch information
                    Dim ConStartPos As Single = 0.0

                    ' ConStartPos restarts at 0 for every phantom bar, so continuous locations are
                    ' measured from the start of each bar. The strings themselves accumulate
                    ' across all phantom bars.
                    For i As Integer = 0 To EachBar.Notches.Count - 1
                        ' Notches with a length of 0 or less are skipped and do not move
                        ' ConStartPos.
                        If EachBar.Notches(i).Length > 0 Then
                            Select Case EachBar.BarType
                                ' Horizontal phantom bars feed the vertical location lists, and
                                ' vertical phantom bars feed the horizontal lists.
                                Case GrilleBarTypes.Horizontal 'Select Case Horizontal
                                    If VertSB.Length > 0 Then
                                        'Continuous
                                        VertSB.Append(", ")
                                    End If
                                    ' Continuous is the gap from the previous kept notch, and
                                    ' baseline is the distance from the bar start. Notches at 10,
                                    ' 25 and 40 give continuous "10, 15, 15" and baseline "10, 25,
                                    ' 40".
                                    VertSB.Append(CStr(EachBar.Notches(i).Length - ConStartPos))
                                    If VertBSB.Length > 0 Then
                                        'Baseline
                                        VertBSB.Append(", ")
                                    End If
                                    VertBSB.Append(CStr(EachBar.Notches(i).Length))
                                Case GrilleBarTypes.Vertical 'Select Cases Vertical
                                    If HorizSB.Length > 0 Then
                                        'Continuous
                                        HorizSB.Append(", ")
                                    End If
                                    HorizSB.Append(CStr(EachBar.Notches(i).Length - ConStartPos))
                                    If HorizBSB.Length > 0 Then
                                        'Baseline
                                        HorizBSB.Append(", ")
                                    End If
                                    HorizBSB.Append(CStr(EachBar.Notches(i).Length))
                            End Select
                            ConStartPos = EachBar.Notches(i).Length
                        End If
                    Next
                End If
            Next

            ' Each list becomes one assembly-level instruction, written only when at least one
            ' notch was recorded.
            If HorizSB.Length > 0 Then
                AddGrilleBOMInstruction(SourceGrilleBOM, "Continuous Horizontal Locations", HorizSB.ToString)
            End If
            If VertSB.Length > 0 Then
                AddGrilleBOMInstruction(SourceGrilleBOM, "Continuous Vertical Locations", VertSB.ToString)
            End If
            If HorizBSB.Length > 0 Then
                AddGrilleBOMInstruction(SourceGrilleBOM, "Baseline Horizontal Locations", HorizBSB.ToString)
            End If
            If VertBSB.Length > 0 Then
                AddGrilleBOMInstruction(SourceGrilleBOM, "Baseline Vertical Locations", VertBSB.ToString)
            End If
            'This section reports any surround group bars to the Grille BOM
            GrilleTemplatePartCounter = New Dictionary(Of String, Integer)(2)
            ' Surround bars are numbered with a fresh counter, so their Bar Num values start again
            ' at 1 per type. There is no phantom-bar branch for these bars.
            For Each EachBar In grilleSettings.OriginalSurroundGrilleBOM
                If EachBar.Quantity > 0 Then

                    BarTemplatePartType = GetGrilleBarTemplatePartType(EachBar, grilleSettings)

                    If Len(BarTemplatePartType) > 0 Then
                        If GrilleTemplatePartCounter.TryGetValue(BarTemplatePartType, GrilleNumber) = False Then
                            GrilleNumber = 1
                        Else
                            GrilleNumber += 1
                        End If
                        GrilleTemplatePartCounter(BarTemplatePartType) = GrilleNumber
                    End If
                    SourceGrillepart = BuildGrilleBarBOMPart(EachBar)
                    If SourceGrillepart IsNot Nothing Then
                        AddGrilleBOMPartInstruction(SourceGrillepart, EachBar, "Bar Num", GrilleNumber)
                        If FindAndSyncTemplatePart(SourceGrilleBOM, SourceGrillepart, BarTemplatePartType) = True Then
                            'This will add the part touse to the sourceGrilleBOM
                            SourceGrilleBOM.Parts.Add(SourceGrillepart)
                        End If
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Depth-first search of SubUnits for the first window whose first glass equals SourceGlass. A
    ''' matching window is returned without searching its own children. Returns Nothing when no
    ''' window matches.
    ''' </summary>
    Public Overridable Function GetGrilleBOMWindow(ByVal SourceWindow As WeltaRia.AWindow, ByVal SourceGlass As Glass) As AWindow
        'This function should find the correct window that contains the Grille Bom
        For Each ChildWindow As AWindow In SourceWindow.SubUnits
            If ChildWindow.glass.Count > 0 AndAlso ChildWindow.glass(0).Equals(SourceGlass) = True Then
                GetGrilleBOMWindow = ChildWindow
            ElseIf ChildWindow.SubUnits.Count > 0 Then
                GetGrilleBOMWindow = GetGrilleBOMWindow(ChildWindow, SourceGlass)
            End If

            If GetGrilleBOMWindow IsNot Nothing Then
                ' Only a window whose first glass matches ends the search; a Nothing result from a
                ' branch lets the loop go on to the next child.
                If GetGrilleBOMWindow.glass.Count > 0 AndAlso GetGrilleBOMWindow.glass(0).Equals(SourceGlass) = True Then 'We found the highest level window in which the Grille is found
                    Exit Function
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the first assembly, in the window's MultiLevelBOM order, whose own name or a nested
    ''' assembly's name contains GrilleLocation. Returns Nothing if none does.
    ''' </summary>
    Private Function GetGrilleAssemblyFromGrilleWindow(ByVal GrilleWindow As WeltaRia.AWindow, ByVal GrilleLocation As String) As MultilevelBom
        'This Function should find the correct multilevel bom in which the grille bar bom information is stored
        For Each ChildMultiLevelBom As MultilevelBom In GrilleWindow.MultiLevelBOM
            GetGrilleAssemblyFromGrilleWindow = GetGrilleAssemblyFromWindowAssembly(GrilleWindow, ChildMultiLevelBom, GrilleLocation)
            If GetGrilleAssemblyFromGrilleWindow IsNot Nothing Then
                Exit Function
            End If
        Next ChildMultiLevelBom

    End Function
    Public Overridable Function GetGrilleAssemblyFromWindowAssembly(ByVal GrilleWindow As WeltaRia.AWindow, ByVal SourceMLB As MultilevelBom, ByVal GrilleLocation As String) As MultilevelBom
        'This Function should find the correct multilevel bom in which the grille bar bom information is stored
        If SourceMLB.Name.Contains(GrilleLocation.ToString) = True Then
            ' The name test is a case-sensitive substring match, and a node is tested before its
            ' children, so the outermost matching assembly wins. A location name contained in
            ' another assembly's name also matches that assembly.
            Return SourceMLB
        End If
        For Each ChildMultiLevelBom As MultilevelBom In SourceMLB
            GetGrilleAssemblyFromWindowAssembly = GetGrilleAssemblyFromWindowAssembly(GrilleWindow, ChildMultiLevelBom, GrilleLocation)

            If GetGrilleAssemblyFromWindowAssembly IsNot Nothing Then
                Exit Function 'When Named correctly, this should always be the case
            End If
        Next ChildMultiLevelBom
    End Function

    ''' <summary>
    ''' Copies answers as assembly instructions named by BackendName, grille-app questions first and
    ''' then glass questions. A question is copied when Visible is True or it is marked
    ''' VisibleInCustomer.
    ''' </summary>
    Public Overridable Sub ReportGrilleQuestions(ByVal SourceGrilleBOM As MultilevelBom, ByVal grilleSettings As GrilleBOMLogic.GrilleBOMSettings)
        Dim SourceGrilleQuestion As Question = Nothing
        Dim SourceGrilleQuestionValue, SourceGlassQuestionValue As String

        For Each SourceGrilleQuestion In grilleSettings.SourceWindow.Grilleapp.Questions
            If SourceGrilleQuestion.Visible = True Or SourceGrilleQuestion.CommonLogicValue = CommonLogicValues.VisibleInCustomer Then
                SourceGrilleQuestionValue = ""
                ' Float and integer answers both use CurrentFloatValue, formatted with the current
                ' culture. Other question types are still written, with an empty value.
                Select Case SourceGrilleQuestion.QuestionType
                    Case QuestionTypes.FloatType, QuestionTypes.IntegerType
                        SourceGrilleQuestionValue = SourceGrilleQuestion.CurrentFloatValue.ToString
                    Case QuestionTypes.SelectionType, QuestionTypes.DatabaseType
                        SourceGrilleQuestionValue = SourceGrilleQuestion.CurrentStringValue
                End Select
                AddGrilleBOMInstruction(SourceGrilleBOM, SourceGrilleQuestion.BackendName, SourceGrilleQuestionValue)
            End If
        Next
        For Each SourceGrilleQuestion In grilleSettings.SourceGlass.Questions
            If SourceGrilleQuestion.Visible = True Or SourceGrilleQuestion.CommonLogicValue = CommonLogicValues.VisibleInCustomer Then
                SourceGlassQuestionValue = ""
                Select Case SourceGrilleQuestion.QuestionType
                    Case QuestionTypes.FloatType, QuestionTypes.IntegerType
                        SourceGlassQuestionValue = SourceGrilleQuestion.CurrentFloatValue.ToString
                    Case QuestionTypes.SelectionType, QuestionTypes.DatabaseType
                        SourceGlassQuestionValue = SourceGrilleQuestion.CurrentStringValue
                End Select
                AddGrilleBOMInstruction(SourceGrilleBOM, SourceGrilleQuestion.BackendName, SourceGlassQuestionValue)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Builds a detached part holding the bar's instructions in a fixed order: quantity, cut
    ''' length, orientation and thickness, then radii, cut angles and notches. Bar Num is added by
    ''' the caller. Numeric values become text by implicit conversion in the current culture.
    ''' </summary>
    Public Overridable Function BuildGrilleBarBOMPart(ByVal SourceGrilleBarBom As GrilleBOMLogic.GrilleBarBom) As MultilevelBomPart
        Dim NotchCount As Integer
        Dim LastValue As Single

        BuildGrilleBarBOMPart = New MultilevelBomPart()
        AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Quantity", SourceGrilleBarBom.Quantity)
        AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Cut Length", SourceGrilleBarBom.Length)
        AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Bar Orient", SourceGrilleBarBom.BarType.ToString)
        AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Bar Thickness", SourceGrilleBarBom.BarThickness)


        ' Inside radius is only reported together with a positive outside radius.
        If SourceGrilleBarBom.OSRadius > 0 Then
            AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Bar Outside Radius", SourceGrilleBarBom.OSRadius)
            AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Bar Inside Radius", SourceGrilleBarBom.ISRadius)
        End If

        ' Angles are held in radians and reported in degrees rounded to 2 places, so 0.7854 rad
        ' gives 45. Both angles are written when either rounds above 0. When neither rounds above
        ' 0, whether negative or near zero, neither is written.
        If Round(SourceGrilleBarBom.BarCutAngle(0) * 180 / PI, 2) > 0 Or Round(SourceGrilleBarBom.BarCutAngle(1) * 180 / PI, 2) > 0 Then
            AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Bar Start Cut Angle", Round(SourceGrilleBarBom.BarCutAngle(0) * 180 / PI, 2))
            AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Bar End Cut Angle", Round(SourceGrilleBarBom.BarCutAngle(1) * 180 / PI, 2))
        End If

        NotchCount = 0
        LastValue = 0
        'If the Grille Bar is "Notched" this makes sure that it is properly drawn.
        'In the core part of his program, the notches/breaks - ie. where other bars
        'cross will be stored as values in the bar X/Y values.  In the Bar BOM these
        'are translated to start locations and lengths.  For "AutoCAD" a bar will not
        'look correct as being drawn because multiple lines have to be drawn for each "notch".
        'For "AutoCAD" this could be drawn correctly by drawing segments for each start location to
        'an end location.
        For i As Integer = 0 To SourceGrilleBarBom.Notches.Count - 1
            ' Uses the same continuous and baseline scheme as the phantom bars. Notches are
            ' numbered from 1, counting only lengths above 0, so 12 and 30 give continuous 12 and
            ' 18 and baseline 12 and 30.
            If SourceGrilleBarBom.Notches(i).Length > 0 Then
                NotchCount += 1
                AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Continuous Bar Notch " & NotchCount, SourceGrilleBarBom.Notches(i).Length - LastValue)
                AddGrilleBOMPartInstruction(BuildGrilleBarBOMPart, SourceGrilleBarBom, "Baseline Bar Notch " & NotchCount, SourceGrilleBarBom.Notches(i).Length)
                LastValue = SourceGrilleBarBom.Notches(i).Length
            End If
        Next
    End Function
    ''' <summary>
    ''' Classifies the bar for template matching. Any positive outside radius makes it "Radius",
    ''' even if it is straight in X or Y. Otherwise, ends within 0.001 in X give "Vertical" and ends
    ''' within 0.001 in Y give "Horizontal", checked in that order, so a zero-length bar counts as
    ''' "Vertical". Surround bars get " Surround" appended, for example "Horizontal Surround".
    ''' </summary>
    Public Overridable Function GetGrilleBarTemplatePartType(ByVal SourceGrilleBarBom As GrilleBOMLogic.GrilleBarBom, ByVal grilleSettings As GrilleBOMLogic.GrilleBOMSettings) As String
        'Depending on the orientation of the bar we can determine the multiple parts that make up the actual bar overall.
        'The name of the part should be the first part of the name of the group of parts to match the template.
        GetGrilleBarTemplatePartType = ""
        If SourceGrilleBarBom.OSRadius > 0 Then
            GetGrilleBarTemplatePartType = "Radius"
        ElseIf Abs(SourceGrilleBarBom.StartX - SourceGrilleBarBom.EndX) < 0.001 Then
            GetGrilleBarTemplatePartType = "Vertical"
        ElseIf Abs(SourceGrilleBarBom.StartY - SourceGrilleBarBom.EndY) < 0.001 Then
            GetGrilleBarTemplatePartType = "Horizontal"
        Else
            GetGrilleBarTemplatePartType = "Skew"
        End If

        'Here we would select the type of group based on the location of the bar.
        Select Case SourceGrilleBarBom.BarType
            Case GrilleBarTypes.Surround
                GetGrilleBarTemplatePartType = GetGrilleBarTemplatePartType & " Surround"
        End Select

        'NOTE: This code assumes that the BOM part names match the template names.  If they do not match - user
        'will need to bypass this.
    End Function

    ''' <summary>
    ''' Adds one named instruction to a part. The value parameter is a String, so numeric arguments
    ''' are converted at the call.
    ''' </summary>
    Public Overridable Sub AddGrilleBOMPartInstruction(ByVal SourcePart As MultilevelBomPart, ByVal SourceGrilleBarBom As GrilleBOMLogic.GrilleBarBom, ByVal InstructionName As String, ByVal InstructionValue As String)
        Dim NewInstruction As MultilevelBomInstruction = Nothing

        'WE need a method for adding instructions to the MultiLevelBomPart object.
        NewInstruction = New MultilevelBomInstruction(InstructionName, InstructionValue)
        If NewInstruction IsNot Nothing Then
            SourcePart.Instructions.Add(NewInstruction)
        End If
    End Sub
    ''' <summary>
    ''' Same as the part version, but the instruction goes on the assembly itself.
    ''' </summary>
    Public Overridable Sub AddGrilleBOMInstruction(ByVal SourceGrilleBOM As MultilevelBom, ByVal InstructionName As String, ByVal InstructionValue As String)
        Dim NewInstruction As MultilevelBomInstruction = Nothing

        'WE need a method for adding instructions to the MultiLevelBomPart object.
        NewInstruction = New MultilevelBomInstruction(InstructionName, InstructionValue)
        If NewInstruction IsNot Nothing Then
            SourceGrilleBOM.Instructions.Add(NewInstruction)
        End If
    End Sub


End Class
