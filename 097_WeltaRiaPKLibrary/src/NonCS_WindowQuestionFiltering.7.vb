' Keeps stile-and-rail door units consistent in three ways. A validation routine forces hidden or
' derived question answers to system-set values. Stacking routines build alignment points along
' each window set and remove near-duplicates. Parametric update routines make sure each sub unit
' carries a drawing parametric of the right kind, then recalculate it. UpdateStileRailParametric
' is the entry point: it dispatches on SubUnitType to per-type handlers that replace or regenerate
' the window's ADP, queue regenerated-but-not-new ADPs in a shared list, and report whether a new
' ADP was created. GenerateStackingAlignmentPoints must call CreateWindowSetStackPoints before
' SortandRemoveDuplicateStackingPoints, because the second only reorders and filters what the
' first added.
Imports WeltaRia
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.ClassLibrary
Imports WeltaRia.CommonLibrary

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary
#Region "Validation Functions"

    ''' <summary>
    ''' Forces answers that are hidden, or that only mirror another question, to system-set values
    ''' depending on the sub unit type, and returns True when any answer was changed. The result is
    ''' set on every change even when history logging is off; logHistory only decides whether
    ''' AddQAScriptHistory records the change.
    ''' </summary>
    Protected Overridable Function StileRailDoorQuestionValidation(ByVal SourceWindow As WeltaRia.AWindow) As Boolean
        Dim logHistory As Boolean
        Dim historyLogged As Boolean = False

        ' Read once so every branch below makes the same choice about writing a QA script history
        ' entry.
        logHistory = ParadigmPlusAppConfigTyped.CanViewQAScriptHistory

        ' The three type checks are separate If blocks, but SubUnitType holds a single value, so
        ' at most one of them runs for a given window.
        If SourceWindow.SubUnitType = SubUnitTypes.Container Then
            Dim numberOfIntermediateRailsControlQuestionGroup As QuestionGroup = Nothing
            Dim intermediateRailCustomControlQuestionGroup As QuestionGroup = Nothing
            Dim numberOfIntermediateStileControlQuestionGroup As QuestionGroup = Nothing
            Dim intermediateStileCustomControlQuestionGroup As QuestionGroup = Nothing
            ' Each group variable passed with a question name is later read for its BackendName
            ' when history is written, and each block reads it only after the matching question
            ' was found.
            Dim numberOfIntermediateRailsControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Number of Intermediate Rails", numberOfIntermediateRailsControlQuestionGroup)
            Dim intermediateRailsCustomControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Custom Number of Intermediate Rails", intermediateRailCustomControlQuestionGroup)
            Dim numberOfIntermediateStilesControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Number of Intermediate Stiles", numberOfIntermediateStileControlQuestionGroup)
            Dim intermediateStilesCustomControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Custom Number of Intermediate Stiles", intermediateStileCustomControlQuestionGroup)

            If Not (numberOfIntermediateRailsControlQuestion Is Nothing) Then
                ' Only a hidden count question is reset; a visible one is left to the user. The
                ' answer named "0" is made visible first so it can be chosen as the current
                ' answer, and it is marked as answered by the system.
                If Not (numberOfIntermediateRailsControlQuestion.Visible) Then
                    If Not (numberOfIntermediateRailsControlQuestion.CurrentFloatValue = 0) Then
                        numberOfIntermediateRailsControlQuestion.Answers.SetVisible(True, "0")
                        numberOfIntermediateRailsControlQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy("0", AnsweredBy.pkSystem)
                        historyLogged = True
                        If (logHistory) Then
                            ' List-style answers are logged by answer name in the fourth argument
                            ' with an empty sixth argument, whereas the float questions below pass
                            ' their value in the sixth argument instead.
                            AddQAScriptHistory(, numberOfIntermediateRailsControlQuestionGroup.BackendName, numberOfIntermediateRailsControlQuestion.BackendName, "0", , String.Empty, SourceWindow)
                        End If
                    End If
                End If
            End If

            If Not (intermediateRailsCustomControlQuestion Is Nothing) Then
                If Not (intermediateRailsCustomControlQuestion.Visible) Then
                    ' The custom rail count is zeroed only when the window has no rail count
                    ' question at all; if the count question exists, the custom entry is left
                    ' alone even while hidden.
                    If numberOfIntermediateRailsControlQuestion Is Nothing Then
                        If Not (intermediateRailsCustomControlQuestion.CurrentFloatValue = 0) Then
                            intermediateRailsCustomControlQuestion.SetCurrentFloatValueAndAnsweredBy(0, AnsweredBy.pkSystem)
                            historyLogged = True
                            If (logHistory) Then
                                AddQAScriptHistory(, intermediateRailCustomControlQuestionGroup.BackendName, intermediateRailsCustomControlQuestion.BackendName, , , "0", SourceWindow)
                            End If
                        End If
                    End If
                End If
            End If

            ' Same rule as for rails: a hidden, nonzero stile count is forced to its "0" answer.
            If Not (numberOfIntermediateStilesControlQuestion Is Nothing) Then
                If Not (numberOfIntermediateStilesControlQuestion.Visible) Then
                    If Not (numberOfIntermediateStilesControlQuestion.CurrentFloatValue = 0) Then
                        numberOfIntermediateStilesControlQuestion.Answers.SetVisible(True, "0")
                        numberOfIntermediateStilesControlQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy("0", AnsweredBy.pkSystem)
                        historyLogged = True
                        If (logHistory) Then
                            AddQAScriptHistory(, numberOfIntermediateStileControlQuestionGroup.BackendName, numberOfIntermediateStilesControlQuestion.BackendName, "0", , String.Empty, SourceWindow)
                        End If
                    End If
                End If
            End If

            If Not (intermediateStilesCustomControlQuestion Is Nothing) Then
                If Not (intermediateStilesCustomControlQuestion.Visible) Then
                    ' As with rails, the hidden custom stile count is cleared only when there is
                    ' no stile count question.
                    If numberOfIntermediateStilesControlQuestion Is Nothing Then
                        If Not (intermediateStilesCustomControlQuestion.CurrentFloatValue = 0) Then
                            intermediateStilesCustomControlQuestion.SetCurrentFloatValueAndAnsweredBy(0, AnsweredBy.pkSystem)
                            historyLogged = True
                            If (logHistory) Then
                                AddQAScriptHistory(, intermediateStileCustomControlQuestionGroup.BackendName, intermediateStilesCustomControlQuestion.BackendName, , , "0", SourceWindow)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' For a wood panel, two derived values are kept in step with their controlling questions:
        ' the custom rail face and the configuration radius.
        If SourceWindow.SubUnitType = SubUnitTypes.WoodPanel Then
            Dim configurationRailFaceControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Configuration Rail Face")

            If Not (configurationRailFaceControlQuestion Is Nothing) Then
                If (configurationRailFaceControlQuestion.Visible) Then
                    ' A face value of zero or less counts as not set, so the custom face keeps
                    ' whatever it holds. Example: face 3.5 with custom 0 sets custom to 3.5, while
                    ' face 0 leaves custom untouched.
                    If (configurationRailFaceControlQuestion.CurrentFloatValue > 0) Then
                        Dim configurationRailCustomFaceControlQuestionGroup As QuestionGroup = Nothing
                        Dim configurationRailCustomFaceControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Configuration Custom Rail Face", configurationRailCustomFaceControlQuestionGroup)
                        'if the custom control is not visible than we make it equal the visible one
                        If Not (configurationRailCustomFaceControlQuestion Is Nothing) Then
                            ' Only a differing value is written, so repeated validation passes do
                            ' not keep reporting a change.
                            If (configurationRailCustomFaceControlQuestion.CurrentFloatValue <> configurationRailFaceControlQuestion.CurrentFloatValue) Then
                                configurationRailCustomFaceControlQuestion.SetCurrentFloatValueAndAnsweredBy(configurationRailFaceControlQuestion.CurrentFloatValue, AnsweredBy.pkSystem)
                                historyLogged = True
                                If (logHistory) Then
                                    AddQAScriptHistory(, configurationRailCustomFaceControlQuestionGroup.BackendName, configurationRailCustomFaceControlQuestion.BackendName, , , configurationRailFaceControlQuestion.CurrentFloatValue.ToString(), SourceWindow)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Dim configurationRadiusQuestionGroup As QuestionGroup = Nothing
            ' The radius question is filled from geometry, not from the entry question; the entry
            ' question only decides whether the copy happens.
            Dim configurationRadiusQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Configuration Radius", configurationRadiusQuestionGroup)
            If Not (configurationRadiusQuestion Is Nothing) Then
                Dim configurationRadiusControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Configuration Radius Entry")
                If Not (configurationRadiusControlQuestion Is Nothing) Then
                    If (configurationRadiusControlQuestion.Visible) Then
                        ' A visible entry answer other than Custom means the radius is derived and
                        ' is copied from the glass geometry; with Custom the user's own value is
                        ' kept.
                        If (configurationRadiusControlQuestion.CurrentAnswerBackendName <> "Custom") Then
                            'custom goes with user input and is not visible
                            'if user selects bow or platform than the rail auto sets to not require populating of the custom box and update the value
                            'this makes the custom always equal the default until the user selects custom in which case it goes back to being visible
                            Dim railSubUnits As WindowList = SourceWindow.SubUnits.GetByType(SubUnitTypes.Glass)
                            ' The copy is skipped unless the panel has exactly one glass sub unit;
                            ' with none or several there is no single dimension to take.
                            If railSubUnits.Count = 1 Then
                                Dim railheightDimension As Dimension = railSubUnits(0).Dimensions.FindByType(MeasurementTypes.ConfigurationRadius)
                                If Not (railheightDimension Is Nothing) Then
                                    ' Example: a ConfigurationRadius dimension of 24 with the
                                    ' question at 20 sets the question to 24 and logs "24"; a
                                    ' question already at 24 is left alone.
                                    If railheightDimension.Value <> configurationRadiusQuestion.CurrentFloatValue Then
                                        configurationRadiusQuestion.SetCurrentFloatValueAndAnsweredBy(railheightDimension.Value, AnsweredBy.pkSystem)
                                        historyLogged = True
                                        If (logHistory) Then
                                            AddQAScriptHistory(, configurationRadiusQuestionGroup.BackendName, configurationRadiusQuestion.BackendName, , , railheightDimension.Value.ToString(), SourceWindow)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' For an intermediate rail, the custom face mirrors a positive face value; otherwise a
        ' negative custom face is normalised to -1.
        If SourceWindow.SubUnitType = SubUnitTypes.IntermediateRail Then
            Dim railConfigurationCustomFaceControlQuestionGroup As QuestionGroup = Nothing
            Dim railConfigurationFaceControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Rail Configuration Face")
            Dim railConfigurationCustomFaceControlQuestion As Question = SourceWindow.QuestionGroups.FindQuestion("Rail Configuration Custom Face", railConfigurationCustomFaceControlQuestionGroup)

            ' AndAlso matters here: CurrentFloatValue is read only after the face question is
            ' known to exist, and a missing face question falls into the Else branch.
            If Not (railConfigurationFaceControlQuestion Is Nothing) AndAlso (railConfigurationFaceControlQuestion.CurrentFloatValue > 0) Then
                If Not (railConfigurationCustomFaceControlQuestion Is Nothing) Then
                    If (railConfigurationCustomFaceControlQuestion.CurrentFloatValue <> railConfigurationFaceControlQuestion.CurrentFloatValue) Then
                        railConfigurationCustomFaceControlQuestion.SetCurrentFloatValueAndAnsweredBy(railConfigurationFaceControlQuestion.CurrentFloatValue, AnsweredBy.pkSystem)
                        historyLogged = True
                        If (logHistory) Then
                            ' Logged after the set, so the value read back from the custom
                            ' question is the newly copied face value.
                            AddQAScriptHistory(, railConfigurationCustomFaceControlQuestionGroup.BackendName, railConfigurationCustomFaceControlQuestion.BackendName, , , railConfigurationCustomFaceControlQuestion.CurrentFloatValue.ToString(), SourceWindow)
                        End If
                    End If
                End If
            Else
                If Not (railConfigurationCustomFaceControlQuestion Is Nothing) Then
                    ' Example: custom -5 becomes -1, custom -1 stays as it is, and zero or
                    ' positive custom values are never changed in this branch.
                    If Not (railConfigurationCustomFaceControlQuestion.CurrentFloatValue = -1) Then
                        If (railConfigurationCustomFaceControlQuestion.CurrentFloatValue < 0) Then
                            railConfigurationCustomFaceControlQuestion.SetCurrentFloatValueAndAnsweredBy(-1, AnsweredBy.pkSystem)
                            historyLogged = True
                            If (logHistory) Then
                                AddQAScriptHistory(, railConfigurationCustomFaceControlQuestionGroup.BackendName, railConfigurationCustomFaceControlQuestion.BackendName, , , railConfigurationCustomFaceControlQuestion.CurrentFloatValue.ToString(), SourceWindow)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return historyLogged

    End Function

#End Region

#Region "When a window is transformed, production rules applied to it"
    ''' <summary>
    ''' Overridable hook with an empty body; no rules are applied here unless a derived class
    ''' supplies them.
    ''' </summary>
    Overridable Sub WindowTransformRules(ByVal SourceWindow As AWindow)

    End Sub

#End Region

#Region "Stacking Points Creation and Maintainence"

    ''' <summary>
    ''' Rebuilds the stacking points of every window set in the engine. Each list is cleared,
    ''' refilled from window, mull, grille bar and daylight-opening positions, then sorted and
    ''' thinned by X tolerance.
    ''' </summary>
    Public Sub GenerateStackingAlignmentPoints(ByVal SourceGrilleEngine As AGrilleEngine)
        For Each wset As Windowset In SourceGrilleEngine.WindowSets
            wset.StackingConnectionPoints.Clear()
            CreateWindowSetStackPoints(SourceGrilleEngine, wset)
            SortandRemoveDuplicateStackingPoints(SourceGrilleEngine, wset)
        Next
    End Sub
    ''' <summary>
    ''' The Obsolete attribute makes the compiler warn every caller; the body still resolves the
    ''' message through the StandardPkLibraryStrings translation table.
    ''' </summary>
    <Obsolete("New function DataAccess.GetStandardPKMessageTranslation should be used instead")> _
    Overridable Function GetStandardPkIlbraryStringsMessage(ByVal param As String) As String
        Return DataAccess.TranslateMessage(param, TranslationTables.StandardPkLibraryStrings)
    End Function
    ''' <summary>
    ''' Adds candidate stacking points for one window set, each labelled with a translated message
    ''' whose numeric id comes with a default English text formatted with the unit's
    ''' VisualIndicator. Y values differ between point kinds, but
    ''' SortandRemoveDuplicateStackingPoints later rebuilds every kept point at the set's StartY
    ''' plus Height, so only X and the description carry through.
    ''' </summary>
    Overridable Sub CreateWindowSetStackPoints(ByVal SourceGrilleEngine As AGrilleEngine, ByVal SourceWindowSet As Windowset)
        Dim currenty As Single = SourceWindowSet.EndY
        Dim currentx As Single = Single.MinValue
        Dim stacklocation As Point
        Dim count As Integer
        Dim gb As GrilleBar
        Dim i As Integer
        Dim dloinstackcount As Integer
        Dim offsetx As Single

        'Clear out all the stacking points for this window set
        SourceWindowSet.StackingConnectionPoints.Clear()

        ' An empty window set ends with an empty list, which the sort routine then skips.
        If SourceWindowSet.Windows.Count <> 0 Then
            ' Add the left most point
            stacklocation = New Point(SourceWindowSet.Windows(0).StartX, currenty, _
                                      String.Format(DataAccess.GetStandardPKMessageTranslation(1050, "Unit {0} left edge"), _
                                                    SourceWindowSet.Windows(0).VisualIndicator))
            SourceWindowSet.StackingConnectionPoints.Add(stacklocation)

            For Each w As AWindow In SourceWindowSet.Windows
                ' Centre is StartX plus half the width. Example: StartX 30 and Width 24 give an X
                ' of 42.
                stacklocation = New Point(w.StartX + (w.Width / 2), currenty, _
                                          String.Format(DataAccess.GetStandardPKMessageTranslation(1051, "Unit {0} center"), _
                                           w.VisualIndicator))
                SourceWindowSet.StackingConnectionPoints.Add(stacklocation)
                stacklocation = New Point(w.EndX, currenty, _
                                          String.Format(DataAccess.GetStandardPKMessageTranslation(1052, "Unit {0} right edge"), _
                                                        w.VisualIndicator))
                SourceWindowSet.StackingConnectionPoints.Add(stacklocation)
                ' A mull point pair is added only when the right mull exists, belongs to this
                ' set's mull collection and has positive width; a zero-width mull adds nothing.
                If Not w.RightMull Is Nothing AndAlso SourceWindowSet.mulls.Contains(w.RightMull) AndAlso w.RightMull.Width > 0 Then
                    stacklocation = New Point(w.RightMull.StartX + (w.RightMull.Width / 2), _
                                              currenty, String.Format(DataAccess.GetStandardPKMessageTranslation(1053, "Mull {0} center"), _
                                                                      w.RightMull.VisualIndicator))
                    SourceWindowSet.StackingConnectionPoints.Add(stacklocation)
                    stacklocation = New Point(w.RightMull.EndX, _
                                              currenty, String.Format(DataAccess.GetStandardPKMessageTranslation(1054, "Mull {0} right edge"), _
                                                                      w.RightMull.VisualIndicator))
                    SourceWindowSet.StackingConnectionPoints.Add(stacklocation)
                End If


                'add stack points for grille bars
                count = 1
                ' Grille bar numbering restarts at 1 for each window and counts only back grille
                ' bars, so labels repeat across windows. The point's X is the bar's DrawStartX.
                If Not IsNothing(w.Grillepattern) AndAlso Not IsNothing(w.Grillepattern.GrilleBars) Then
                    For Each gb In w.Grillepattern.GrilleBars
                        If gb.GrilleBarType = GrilleBarTypes.BackGrilleBar Then
                            stacklocation = New Point(gb.DrawStartX, w.Height, _
                                                      String.Format(DataAccess.GetStandardPKMessageTranslation(1055, "Grille Bar {0}"), _
                                                                    count.ToString()))
                            SourceWindowSet.StackingConnectionPoints.Add(stacklocation)
                            count = count + 1
                        End If
                    Next
                End If

                'add stack point for dlos            
                dloinstackcount = 1
                ' Daylight openings are taken from the window's glass entries. A point is placed
                ' midway in each gap between consecutive entries, so a window with one glass entry
                ' or none adds nothing here.
                If w.glass.Count > 1 Then
                    For i = 0 To w.glass.Count - 2
                        'dont find the middle of dlos that are not there
                        If w.glass(i + 1).StartX > w.glass(i).StartX + w.glass(i).Width Then
                            ' Example: glass at StartX 0 with Width 10, and the next at StartX 12,
                            ' leave a gap of 2; half is 1, plus 10 gives an X of 11. Entries that
                            ' touch or overlap fail the check above, add no point and do not
                            ' advance the DLO number.
                            offsetx = (w.glass(i + 1).StartX - (w.glass(i).StartX + w.glass(i).Width)) / 2
                            offsetx = offsetx + w.glass(i).StartX + w.glass(i).Width
                            stacklocation = New Point(offsetx, SourceWindowSet.Height, _
                                                      String.Format(DataAccess.GetStandardPKMessageTranslation(1056, "DLO {0}"), _
                                                                    dloinstackcount.ToString()))

                            SourceWindowSet.StackingConnectionPoints.Add(stacklocation)
                            dloinstackcount = dloinstackcount + 1
                        End If
                    Next
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the current points into an array, sorts it with PointComparer, then rebuilds the
    ''' list, keeping a point only when no already-kept point lies within the stacking tolerance in
    ''' X. The earlier point in sorted order wins, so its description is the one kept. Example with
    ''' tolerance 0.0625 and points sorted as 10.0, 10.05, 10.1: 10.05 is dropped, but 10.1 is kept
    ''' because it is compared only with the kept 10.0.
    ''' </summary>
    Overridable Sub SortandRemoveDuplicateStackingPoints(ByVal SourceGrilleEngine As AGrilleEngine, ByVal SourceWindowSet As Windowset)
        Dim counter As Integer
        Dim currentpoint As Point
        Dim x_points() As Point = Nothing

        For Each currentpoint In SourceWindowSet.StackingConnectionPoints
            If x_points Is Nothing Then
                ' The array grows by one slot per point; the first pass creates a single slot
                ' because UBound cannot be taken on Nothing.
                ReDim x_points(0)
            Else
                ReDim Preserve x_points(UBound(x_points) + 1)
            End If
            x_points(UBound(x_points)) = currentpoint
        Next
        If Not x_points Is Nothing Then
            Array.Sort(x_points, New PointComparer())

            ' The list is cleared only after the array holds every point, so the array is the sole
            ' source for the rebuild.
            SourceWindowSet.StackingConnectionPoints.Clear()
            For counter = 0 To UBound(x_points)
                Dim exists As Boolean = False
                For Each currentpoint In SourceWindowSet.StackingConnectionPoints
                    If Math.Abs(currentpoint.X - x_points(counter).X) <= GetStackingPointTolerance() Then
                        exists = True
                        Exit For
                    End If
                Next
                If Not exists Then
                    ' Each kept point becomes a fresh Point at the set's bottom edge, StartY plus
                    ' Height, whatever Y it was created with.
                    SourceWindowSet.StackingConnectionPoints.Add(New Point(x_points(counter).X, SourceWindowSet.StartY + SourceWindowSet.Height, x_points(counter).Description))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Overridable so a derived class can change the X distance within which two stacking points
    ''' count as the same; the base value is one sixteenth. It is called once per comparison in the
    ''' dedupe loop.
    ''' </summary>
    Overridable Function GetStackingPointTolerance() As Single
        Dim tolerance As Single = 0.0625
        Return tolerance
    End Function
#End Region

#Region "Stile And Rail Door Parametric Updating"

    ''' <summary>
    ''' Hook run before any parametric update, with the window already redirected to its container
    ''' where that applies; empty in this class.
    ''' </summary>
    Protected Overridable Sub BeforeUpdateStileRailParametric(ByVal window As AWindow)
        ' Do Nothing
    End Sub

    ''' <summary>
    ''' Entry point for one window. A True result from the recursive update means a new ADP was
    ''' created, and the ADP is recalculated through RecalculateADP. ADPs that were only regenerated
    ''' are collected in ADPsToRecalc and recalculated one by one afterwards.
    ''' </summary>
    Public Sub UpdateStileRailParametric(ByVal window As AWindow)
        ' A wood panel whose parent is a container is processed as the container, so the update
        ' starts one level up.
        If window.SubUnitType = SubUnitTypes.WoodPanel AndAlso window.ParentWindow IsNot Nothing AndAlso window.ParentWindow.SubUnitType = SubUnitTypes.Container Then
            'Always pass the shape up to the container window so that we create proper grooves when gaps are 0 between panels
            window = window.ParentWindow
        End If

        'Virtual/Override Method
        BeforeUpdateStileRailParametric(window)

        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <UpdateStileRailParametric> - Start")

        ' Filled by the per-type handlers, which add their window's ADP only when regeneration
        ' changed it and no new ADP was made.
        Dim ADPsToRecalc As New List(Of AAdvacnedDrawingParametric)

        If UpdateStileRailParametricRecurse(window, ADPsToRecalc) Then
            RecalculateADP(window)
        End If

        ' Count is an Integer used as a condition, so any nonzero count enters the block.
        If ADPsToRecalc.Count Then
            Dim topWindow As AWindow = GetMainWindow(window)
            ' And binds tighter than Or in VB, so this reads (Width > 0 And Height > 0) Or not a
            ' custom door sub unit. Recalculation is skipped only when the top window is a custom
            ' door sub unit with zero or negative width or height.
            If topWindow.Width > 0 And topWindow.Height > 0 Or topWindow.SubUnitType <> SubUnitTypes.CustomDoorSubUnit Then
                For Each adp As AAdvacnedDrawingParametric In ADPsToRecalc
                    ' Entries can be Nothing because handlers add the result of a TryCast on
                    ' window.ADP.
                    If adp IsNot Nothing Then
                        adp.Recalculate()
                    End If
                Next
            End If
        End If


        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <UpdateStileRailParametric> - End")

    End Sub

    Public Sub UpdateStileRailParametric(ByVal windowset As AWindowset)
        If UpdateStileRailParametricRecurse(windowset) Then
            RecalculateADP(windowset)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on SubUnitType to the handler for that kind of sub unit; a type not listed
    ''' returns False. Whichever handler runs, the ADP is afterwards re-initialised if its
    ''' AssignedWindow is not this window.
    ''' </summary>
    Private Function UpdateStileRailParametricRecurse(ByVal window As AWindow, ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        '*****************************************************************************
        'Subroutine Name:  2. UpdateStileRailParametricRecurse(window as AWindow)
        '
        'Description:   This subroutine will go through the passed in window and update
        '               all parameric within the subunit recursively.
        '
        'Inputs: AWindow
        '
        'Returns:   boolean
        '*****************************************************************************
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <UpdateStileRailParametricRecurse> - Start")
        Dim retval As Boolean = False

        Select Case window.SubUnitType
            Case SubUnitTypes.CustomDoorSubUnit
                retval = UpdateSRDoorParametric(window, ADPsToRecalc)
            Case SubUnitTypes.Glass
                retval = UpdateSRGlassParametric(window, ADPsToRecalc)
            Case SubUnitTypes.WoodPanel
                retval = UpdateSRWoodPanelParametric(window, ADPsToRecalc)
            Case SubUnitTypes.Stile
                retval = UpdateSRStileParametric(window, ADPsToRecalc)
            Case SubUnitTypes.Rail
                retval = UpdateSRRailParametric(window, ADPsToRecalc)
            Case SubUnitTypes.IntermediateRail
                retval = UpdateSRIntermediateRailParametric(window, ADPsToRecalc)
            Case SubUnitTypes.IntermediateStile
                retval = UpdateSRIntermediateStileParametric(window, ADPsToRecalc)
            Case SubUnitTypes.Slab
                retval = UpdateSRSlabParametric(window, ADPsToRecalc)
            Case SubUnitTypes.Container
                retval = UpdateSRContainerParametric(window, ADPsToRecalc)
            Case SubUnitTypes.ContinuousIntermediateRail
                retval = UpdateSRContinuousIntermediateRailParametric(window, ADPsToRecalc)
            Case SubUnitTypes.DoorSystem
                retval = UpdateSRDoorSystemParametric(window, ADPsToRecalc)
        End Select
        'Do not need to loop through the subwindows - this is recursive.
        If window.ADP IsNot Nothing AndAlso DirectCast(window.ADP, AAdvacnedDrawingParametric).AssignedWindow IsNot window Then
            ' An ADP whose AssignedWindow is some other window is passed back through
            ' InitializeNewADP together with this window.
            InitializeNewADP(window, DirectCast(window.ADP, AAdvacnedDrawingParametric))
        End If
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <UpdateStileRailParametricRecurse> - End", "Return Value = " & retval.ToString())
        Return retval
    End Function

    Private Function UpdateStileRailParametricRecurse(ByVal windowset As AWindowset) As Boolean
        'Place code here if we ever need to perform actions to the windowset that affect the updating of child units
        Dim changed As Boolean = False
        Return changed
    End Function

    ''' <summary>
    ''' Walks ParentWindow links to the topmost window and applies the size test there, but
    ''' recalculates the ADP that GetADP returns for the window passed in. Returns True only when
    ''' such an ADP was found and recalculated.
    ''' </summary>
    Protected Function RecalculateADP(ByVal window As AWindow) As Boolean
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <RecalculateADP(AWindow)> - Start")
        Dim aw As AWindow = window
        Dim adp As AAdvacnedDrawingParametric
        Dim retval As Boolean = False

        'assign to the top most parent in the chain
        While Not aw.ParentWindow Is Nothing
            aw = aw.ParentWindow
        End While

        ' Same precedence as in UpdateStileRailParametric: a top window that is not a custom door
        ' sub unit passes even with zero size.
        If aw.Width > 0 And aw.Height > 0 Or aw.SubUnitType <> SubUnitTypes.CustomDoorSubUnit Then
            adp = GetADP(window)

            If Not adp Is Nothing Then
                adp.Recalculate()
                retval = True
            End If
        End If
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <RecalculateADP> - End", "Return Value = " & retval.ToString())
        Return retval
    End Function

    ''' <summary>
    ''' No size check here; any ADP that GetADP returns for the windowset is recalculated.
    ''' </summary>
    Protected Function RecalculateADP(ByVal windowset As AWindowset) As Boolean
        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <RecalculateADP(AWindowset)> - Start")
        Dim adp As AAdvacnedDrawingParametric
        Dim retval As Boolean = False

        adp = GetADP(windowset)
        If Not adp Is Nothing Then
            adp.Recalculate()
            retval = True
        End If

        StatusLogging.WriteSimpleLogMessage("[Stile & Rail Door Logging]:  <RecalculateADP(AWindowset)> - End", "Return Value = " & retval.ToString())
        Return retval
    End Function

    ''' <summary>
    ''' Ensures the glass sub unit carries a SnRGlassPanelParametric and regenerates it from the
    ''' window. Returns True only when a new parametric was created.
    ''' </summary>
    Private Function UpdateSRGlassParametric(ByVal window As AWindow, ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim changed As Boolean = False
        Dim panel As SnRGlassPanelParametric
        Dim oldshape As ExtendedShapes = window.Shape
        Dim updatedGrayGenerate As Boolean = False

        panel = TryCast(window.ADP, SnRGlassPanelParametric)
        ' An ADP of another type lends its Shape to the replacement, so the drawn shape survives
        ' the type change; with no ADP at all, the window's own Shape is used.
        If panel Is Nothing And window.ADP IsNot Nothing Then
            'Window has a parametric but it is not a window panel parametric
            oldshape = TryCast(window.ADP, AAdvacnedDrawingParametric).Shape

            'Dispose of the old parametric
            window.ADP.Dispose()
            ' Cleared after Dispose so the window no longer refers to the disposed object.
            window.ADP = Nothing
        End If

        If panel Is Nothing Then
            panel = NewSRGlassParametric(window, oldshape)
            changed = True
        End If

        ' The call sits on the left of Or, so it runs every time; VB's Or does not short-circuit
        ' in any case.
        updatedGrayGenerate = GenerateFromWindow(panel, window) Or updatedGrayGenerate

        'If Not changed and GenerateFromWindow() updated this ADP, 
        'We need to add the adp to the list to have it recalculated
        If updatedGrayGenerate AndAlso Not changed Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If

        Return changed
    End Function

    ''' <summary>
    ''' Overridable factory, so a derived class can supply its own glass parametric. The shape is
    ''' set after InitializeNewADP, so the carried-over shape is the one the panel ends with.
    ''' </summary>
    Overridable Function NewSRGlassParametric(ByVal window As AWindow, ByVal oldShape As ExtendedShapes) As SnRGlassPanelParametric
        Dim panel As New SnRGlassPanelParametric()
        Me.InitializeNewADP(window, panel)
        panel.Shape = oldShape

        Return panel
    End Function

    ''' <summary>
    ''' Chooses the wood panel parametric by a special panel type fetched by name from
    ''' WindowsetInitialSetup in the private windowset library. Each special type has its own
    ''' handler; any other type gets a plain SnRWoodPanelParametric handled like glass. Groove and
    ''' clavos adorners are then refreshed on whatever ADP the window ends up with.
    ''' </summary>
    Private Function UpdateSRWoodPanelParametric(ByVal window As AWindow, ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim changed As Boolean = False
        ' Late-bound call through RunPKLibraryClassFunction; its result is converted to
        ' StandardSpecialTypes on assignment.
        Dim specialType As SpecialConfigurationParametric.StandardSpecialTypes = LibraryObject.RunPKLibraryClassFunction(Enumerations.ClassLibraries.PrivateWindowsetLibrary,
                                        "WindowsetInitialSetup",
                                        "GetSRSpecialPanelType",
                                        New Object() {window})
        Dim updatedGrayGenerate As Boolean = False

        Select Case specialType
            Case SpecialConfigurationParametric.StandardSpecialTypes.Circle
                changed = UpdateSRCircleInsetParametric(window, ADPsToRecalc)
            Case SpecialConfigurationParametric.StandardSpecialTypes.CrossBuck
                changed = UpdateSRCrossBuckParametric(window, ADPsToRecalc)
            Case SpecialConfigurationParametric.StandardSpecialTypes.ThreeBottomTwoTopPattern
                changed = UpdateSRThreeBottomTwoTopParametric(window, ADPsToRecalc)
            Case SpecialConfigurationParametric.StandardSpecialTypes.ClippedCornersPattern
                changed = UpdateSRClippedCornersParametric(window, ADPsToRecalc)
            Case SpecialConfigurationParametric.StandardSpecialTypes.SpecialPattern
                changed = UpdateSRSpecialParametric(window, ADPsToRecalc)
            Case Else
                ' Same replace-or-reuse rule as the glass handler: an ADP of another type gives up
                ' its Shape and is disposed.
                Dim oldshape As ExtendedShapes = window.Shape
                Dim panel As SnRWoodPanelParametric

                panel = TryCast(window.ADP, SnRWoodPanelParametric)
                If panel Is Nothing And window.ADP IsNot Nothing Then
                    'Window has a parametric but it is not a window panel parametric
                    oldshape = TryCast(window.ADP, AAdvacnedDrawingParametric).Shape

                    'Dispose of the old parametric
                    window.ADP.Dispose()
                    window.ADP = Nothing
                End If

                If panel Is Nothing Then
                    panel = New SnRWoodPanelParametric()
                    Me.InitializeNewADP(window, panel)
                    panel.Shape = oldshape
                    changed = True
                End If

                updatedGrayGenerate = GenerateFromWindow(panel, window) Or updatedGrayGenerate
        End Select
        'The groove adorner is recreated and the clavos adorner is removed.
        updatedGrayGenerate = UpdateGrooveAdornerParametric(window) Or updatedGrayGenerate

        'We check for existing clavos and update it. If n/a, remove. If not existing, look to see if exists now.
        updatedGrayGenerate = UpdateClavosParametric(window) Or updatedGrayGenerate

        'If Not changed and GenerateFromWindow() updated this ADP, 
        'We need to add the adp to the list to have it recalculated
        If updatedGrayGenerate AndAlso Not changed Then
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If

        Return changed
    End Function

    ''' <summary>
    ''' Adds, regenerates or removes the "Groove" adorner on the window's ADP according to the
    ''' Groove Type answer. A missing question or missing current answer leaves the backend name at
    ''' "None", which removes an existing groove. Returns True for a new groove, the regeneration
    ''' result for an existing one, and False after a removal or when the window has no
    ''' AAdvacnedDrawingParametric.
    ''' </summary>
    Private Function UpdateGrooveAdornerParametric(ByVal window As AWindow) As Boolean
        Dim isGrooveTypeAnswerBlank As Boolean
        Dim grooveAdornerStringKey As String = "Groove"
        Dim existingGrooveAdorner As GrooveAdorner = Nothing
        Dim adp As AAdvacnedDrawingParametric = Nothing
        Dim retval As Boolean = False

        Dim controlQuestionBackendname As String = "None"

        If window IsNot Nothing Then
            Dim grooveTypeQuestion As Question = Nothing
            'To find if NON CS window style has a template than can add a rail jpoint groove. 

            grooveTypeQuestion = window.QuestionGroups.FindQuestion("Groove Type")
            If grooveTypeQuestion IsNot Nothing AndAlso grooveTypeQuestion.CurrentAnswer IsNot Nothing Then
                isGrooveTypeAnswerBlank = grooveTypeQuestion.CurrentAnswer.IsBlankAnswer()
                controlQuestionBackendname = grooveTypeQuestion.CurrentAnswer.BackendName
            End If

            adp = TryCast((window.ADP), AAdvacnedDrawingParametric)
            If adp IsNot Nothing Then
                If adp.Adorners.ContainsKey(grooveAdornerStringKey) Then
                    If controlQuestionBackendname = "None" OrElse isGrooveTypeAnswerBlank Then
                        adp.Adorners.Remove(grooveAdornerStringKey)
                    Else
                        existingGrooveAdorner = TryCast(adp.Adorners(grooveAdornerStringKey), GrooveAdorner)
                        If existingGrooveAdorner IsNot Nothing Then
                            retval = GenerateFromWindow(existingGrooveAdorner, window)
                        End If
                    End If
                Else
                    If controlQuestionBackendname <> "None" AndAlso Not isGrooveTypeAnswerBlank Then
                        ' The new adorner is built against this ADP and regenerated before it is
                        ' stored; retval is then forced to True whatever GenerateFromWindow
                        ' returned, since adding counts as a change.
                        existingGrooveAdorner = New GrooveAdorner(adp)
                        retval = GenerateFromWindow(existingGrooveAdorner, window)
                        adp.Adorners.Add(grooveAdornerStringKey, existingGrooveAdorner)
                        retval = True
                    End If
                End If
            End If
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Works like the groove update but for the "Clavos" adorner, with differences: nothing happens
    ''' unless the Clavos Type question exists, and the backend name starts empty rather than
    ''' "None". Returns True only for a newly added adorner or for a regeneration that reports a
    ''' change.
    ''' </summary>
    Private Function UpdateClavosParametric(ByVal window As AWindow) As Boolean
        Dim clavosAdornerStringKey As String = "Clavos"
        Dim addedNewAdorner As Boolean = False
        Dim adp As AAdvacnedDrawingParametric = Nothing
        Dim existingClavosAdorner As ClavosAdorner = Nothing
        Dim isClavosTypeAnswerBlank As Boolean
        Dim controlQuestionBackEndName As String = String.Empty

        If window IsNot Nothing Then
            'Perform the following:
            '  1. See if there are clavos

            Dim clavosTypeQuestion As Question = Nothing

            clavosTypeQuestion = window.QuestionGroups.FindQuestion("Clavos Type")
            If clavosTypeQuestion IsNot Nothing Then
                If clavosTypeQuestion.CurrentAnswer IsNot Nothing Then
                    isClavosTypeAnswerBlank = clavosTypeQuestion.CurrentAnswer.IsBlankAnswer()
                    controlQuestionBackEndName = clavosTypeQuestion.CurrentAnswerBackendName
                End If

                adp = TryCast((window.ADP), AAdvacnedDrawingParametric)
                If adp IsNot Nothing Then
                    If adp.Adorners.ContainsKey(clavosAdornerStringKey) Then
                        ' newDict collects every adorner except the clavos one while the existing
                        ' clavos adorner is picked out. On the keep path, the clavos entry is
                        ' added to newDict after all the others, and newDict then replaces
                        ' adp.Adorners.
                        Dim newDict As New Dictionary(Of String, AADPAdorner)

                        'Remove the Existing Clavos Adorner
                        For Each kvp As KeyValuePair(Of String, AADPAdorner) In adp.Adorners
                            Dim key As String = kvp.Key
                            If key = clavosAdornerStringKey Then
                                existingClavosAdorner = TryCast(kvp.Value, ClavosAdorner)
                            Else
                                newDict.Add(kvp.Key, kvp.Value)
                            End If
                        Next

                        ' On None or a blank answer, newDict is discarded and the entry is removed
                        ' from the original dictionary; the return stays False.
                        If controlQuestionBackEndName = "None" OrElse isClavosTypeAnswerBlank = True Then
                            adp.Adorners.Remove(clavosAdornerStringKey)
                        Else
                            ' If the value stored under the key is not a ClavosAdorner, TryCast
                            ' gave Nothing and adp.Adorners is left as it was.
                            If existingClavosAdorner IsNot Nothing Then
                                addedNewAdorner = GenerateFromWindow(existingClavosAdorner, window)
                                newDict.Add(clavosAdornerStringKey, existingClavosAdorner)
                                adp.Adorners = newDict
                            End If
                        End If
                    Else
                        'The clavos does not exist in the adorners collection. 
                        If controlQuestionBackEndName <> "None" Then
                            If isClavosTypeAnswerBlank = True Then
                                ' A blank answer with no existing adorner leaves everything
                                ' unchanged; Exit Function returns the function's default, False.
                                Exit Function
                            Else
                                existingClavosAdorner = New ClavosAdorner(adp)
                                addedNewAdorner = GenerateFromWindow(existingClavosAdorner, window)
                                adp.Adorners.Add(clavosAdornerStringKey, existingClavosAdorner)
                                addedNewAdorner = True
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return addedNewAdorner
    End Function

    ''' <summary>
    ''' Reuses the ADP only when it is a SpecialConfigurationParametric already set to
    ''' SpecialPattern. A special parametric of another pattern is disposed and replaced like any
    ''' other foreign ADP. Returns True only for a new panel.
    ''' </summary>
    Protected Overridable Function UpdateSRSpecialParametric(ByVal window As AWindow, ByVal ADPsToRecalc As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim panel As SpecialConfigurationParametric
        Dim newPanel As Boolean = False
        Dim oldshape As ExtendedShapes = window.Shape
        Dim updatedGrayGenerate As Boolean = False

        panel = TryCast(window.ADP, SpecialConfigurationParametric)
        'found an ADP, however, it is not of the same type as we expect
        If panel IsNot Nothing AndAlso panel.StandardSpecialPanelType <> SpecialConfigurationParametric.StandardSpecialTypes.SpecialPattern Then
            panel = Nothing
        End If
        If panel Is Nothing And window.ADP IsNot Nothing Then
            'Window has a parametric but it is not a window panel parametric
            oldshape = TryCast(window.ADP, AAdvacnedDrawingParametric).Shape

            'Dispose of the old parametric
            window.ADP.Dispose()
            window.ADP = Nothing
        End If

        If panel Is Nothing Then
            panel = New SpecialConfigurationParametric()
            ' InitializeNewSpecialPanelADP receives the pattern type; the carried-over shape is
            ' then written to both the panel and its ParentParametric so the two agree.
            Me.InitializeNewSpecialPanelADP(window, panel, SpecialConfigurationParametric.StandardSpecialTypes.SpecialPattern)

            'retain the shape
            panel.Shape = oldshape
            panel.ParentParametric.Shape = oldshape
            newPanel = True
        End If

        'Perform a GenerateFromWindow() on the sub unit parametric because there are cases
        '   where only the size will change and the shape will not.  So we need to make 
        '   sure that the line gen's get updated correctly

        updatedGrayGenerate = GenerateFromWindow(panel, window) Or updatedGrayGenerate

        'If Not newPanel and GenerateFromWindow() updated this ADP, 
        'We need to add the adp to the list to have it recalculated
        If updatedGrayGenerate AndAlso Not newPanel Then
            ' As in the other handlers, only an existing panel that regeneration changed is queued
            ' for recalculation.
            ADPsToRecalc.Add(TryCast(window.ADP, AAdvacnedDrawingParametric))
        End If

        Return newPanel
    End Function
#End Region

End Class
