Imports System.Runtime.CompilerServices
Imports WeltaRia.VSABrowsing.Extensions

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits VSAPKLibrary

#Region "Mirror Logic for Grille Pattern General and Relationship Questions"

    ''' <summary>
    ''' Ladder is the only pattern here with one-sided bar answers to flip. Custom spacing is
    ''' mirrored only after glass questions match.
    ''' </summary>
    Private Function MirrorGlassQA_Ladder(ByVal SourceGrillePattern As AGrillePattern, ByVal TargetGrillePattern As AGrillePattern, ByVal SourceGlass As Glass, ByVal TargetGlass As Glass, _
    ByVal MirrorOptions As MirrorGrilleOptions, ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As IList(Of String)) As Boolean

        'Match Grille Qs
        If Me.MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then
            ' Runs after MatchGlassQA, so it flips whatever one-sided answer the target holds at
            ' that point. Answers other than the two one-sided values are left as they are.
            Select Case MirrorDirection
                ' A left/right mirror only swaps which side the vertical bars are on. Horizontal
                ' bars are untouched.
                Case MirrorGrilleDirections.Left_To_Right, MirrorGrilleDirections.Right_To_Left
                    Dim vertQ As Question = TargetGlass.Questions("Vertical Bars")
                    If Not vertQ Is Nothing AndAlso Not vertQ.CurrentAnswer Is Nothing Then
                        Dim vertAns As Answer
                        Select Case vertQ.CurrentAnswer.BackendName
                            Case "Left Only"
                                vertAns = vertQ.Answers("Right Only")
                                ' The swap is skipped when the target question does not offer the
                                ' opposite answer.
                                If Not vertAns Is Nothing Then TargetGrillePattern.TrackQuestionChange(vertQ, vertAns, AnsweredBy.CORRECTION)
                            Case "Right Only"
                                vertAns = vertQ.Answers("Left Only")
                                If Not vertAns Is Nothing Then TargetGrillePattern.TrackQuestionChange(vertQ, vertAns, AnsweredBy.CORRECTION)
                        End Select
                    End If

                ' A top/bottom mirror only swaps which side the horizontal bars are on. Vertical
                ' bars are untouched.
                Case MirrorGrilleDirections.Bottom_To_Top, MirrorGrilleDirections.Top_To_Bottom
                    Dim horzQ As Question = TargetGlass.Questions("Horizontal Bars")
                    If Not horzQ Is Nothing AndAlso Not horzQ.CurrentAnswer Is Nothing Then
                        Dim horzAns As Answer
                        Select Case horzQ.CurrentAnswer.BackendName
                            Case "Top Only"
                                horzAns = horzQ.Answers("Bottom Only")
                                If Not horzAns Is Nothing Then TargetGrillePattern.TrackQuestionChange(horzQ, horzAns, AnsweredBy.CORRECTION)
                            Case "Bottom Only"
                                horzAns = horzQ.Answers("Top Only")
                                If Not horzAns Is Nothing Then TargetGrillePattern.TrackQuestionChange(horzQ, horzAns, AnsweredBy.CORRECTION)
                        End Select
                    End If

            End Select

            'Custom Specify Details
            If Me.MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If
        End If

        'Return Status
        Return False
    End Function

    ''' <summary>
    ''' Unlike the Ladder variant, no bar-side answers are flipped. Only question matching and
    ''' custom spacing are mirrored, and custom spacing runs only when matching succeeds.
    ''' </summary>
    Private Function MirrorGlassQA_Sunburst(ByVal SourceGrillePattern As AGrillePattern, ByVal TargetGrillePattern As AGrillePattern, ByVal SourceGlass As Glass, ByVal TargetGlass As Glass, _
    ByVal MirrorOptions As MirrorGrilleOptions, ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As IList(Of String)) As Boolean

        'Match Grille Qs
        If Me.MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then

            'Custom Specify Details
            If Me.MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If
        End If

        'Return Status
        Return False
    End Function

    ''' <summary>
    ''' Same steps as the Sunburst variant.
    ''' </summary>
    Private Function MirrorGlassQA_Spoke(ByVal SourceGrillePattern As AGrillePattern, ByVal TargetGrillePattern As AGrillePattern, ByVal SourceGlass As Glass, ByVal TargetGlass As Glass, _
    ByVal MirrorOptions As MirrorGrilleOptions, ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As IList(Of String)) As Boolean

        'Match Grille Qs
        If Me.MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then

            'Custom Specify Details
            If Me.MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If
        End If

        'Return Status
        Return False
    End Function

    Private Function MirrorGlassQA_Renaissance(ByVal SourceGrillePattern As AGrillePattern, ByVal TargetGrillePattern As AGrillePattern, ByVal SourceGlass As Glass, ByVal TargetGlass As Glass, _
    ByVal MirrorOptions As MirrorGrilleOptions, ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As IList(Of String)) As Boolean

        'Match Grille Qs
        If Me.MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then

            'Custom Specify Details
            If Me.MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If
        End If

        'Return Status
        Return False
    End Function

    Private Function MirrorGlassQA_Gothic(ByVal SourceGrillePattern As AGrillePattern, ByVal TargetGrillePattern As AGrillePattern, ByVal SourceGlass As Glass, ByVal TargetGlass As Glass, _
    ByVal MirrorOptions As MirrorGrilleOptions, ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As IList(Of String)) As Boolean

        'Match Grille Qs
        If Me.MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then

            'Custom Specify Details
            If Me.MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If
        End If

        'Return Status
        Return False
    End Function

    Private Function MirrorGlassQA_Scallops(ByVal SourceGrillePattern As AGrillePattern, ByVal TargetGrillePattern As AGrillePattern, ByVal SourceGlass As Glass, ByVal TargetGlass As Glass, _
    ByVal MirrorOptions As MirrorGrilleOptions, ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As IList(Of String)) As Boolean

        'Match Grille Qs
        If Me.MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then

            'Custom Specify Details
            If Me.MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If
        End If

        'Return Status
        Return False
    End Function

    Private Function MirrorGlassQA_Diamond(ByVal SourceGrillePattern As AGrillePattern, ByVal TargetGrillePattern As AGrillePattern, ByVal SourceGlass As Glass, ByVal TargetGlass As Glass, _
    ByVal MirrorOptions As MirrorGrilleOptions, ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As IList(Of String)) As Boolean

        'Match Grille Qs
        If Me.MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then

            'Custom Specify Details
            If Me.MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If
        End If

        'Return Status
        Return False
    End Function

    ''' <summary>
    ''' Mirrors custom bar spacing along the axis given by MirrorDirection and leaves the other axis
    ''' alone. Always returns True.
    ''' </summary>
    Private Function MirrorCustomSpecifyOptions(ByVal SourceGrillePattern As AGrillePattern, ByVal TargetGrillePattern As AGrillePattern, ByVal SourceGlass As Glass, ByVal TargetGlass As Glass, _
       ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As IList(Of String)) As Boolean

        Dim targWide As Integer = 0
        Dim targHigh As Integer = 0

        'Get Target High/Wide Glass QA
        Dim targWideQ As Question = TargetGlass.Questions("Number Wide")
        If targWideQ IsNot Nothing Then
            ' Convert.ToInt32 rounds a fractional value to the nearest whole number, with halves
            ' going to even, so 2.5 becomes 2. When the question is missing the count stays 0, and
            ' the panel loops below run zero times.
            targWide = Convert.ToInt32(targWideQ.CurrentFloatValue)
        End If
        Dim targHighQ As Question = TargetGlass.Questions("Number High")
        If targHighQ IsNot Nothing Then
            targHigh = Convert.ToInt32(targHighQ.CurrentFloatValue)
        End If

        'Custom Specify Details
        Dim proceedCustomSpecify As Boolean = False
        Dim targDivTypeQ As Question = TargetGlass.Questions("Grille Division Type")
        ' Custom spacing is only mirrored when the target's division type is Custom Specify.
        ' Otherwise nothing below runs, and the function still returns True.
        If targDivTypeQ IsNot Nothing AndAlso targDivTypeQ.CurrentAnswer IsNot Nothing AndAlso targDivTypeQ.CurrentAnswer.BackendName = "Custom Specify" Then
            proceedCustomSpecify = True
        End If

        If proceedCustomSpecify Then
            'Add Grilles to target
            TargetGrillePattern.grilleEngine.ApplyGrilles()

            Dim sourceCustomSpecifyQ As Question = SourceGlass.Questions("Custom Specify Type")
            Dim targCustomSpecifyQ As Question = TargetGlass.Questions("Custom Specify Type")
            If sourceCustomSpecifyQ IsNot Nothing AndAlso targCustomSpecifyQ IsNot Nothing Then
                'Glass Level Variables
                Dim sourceNumVertPanels As Integer = 0
                Dim sourceNumHorzPanels As Integer = 0

                'Store current A/S and then set A/S to DLO if necessary
                Dim sourceCurrentAnswer As Answer = sourceCustomSpecifyQ.CurrentAnswer
                Dim targCurrentAnswer As Answer = targCustomSpecifyQ.CurrentAnswer
                Dim sourceDLOAns As Answer
                ' Both questions are forced to measure left to right, top to bottom. This gives
                ' source and target the same reference while the values are copied. It happens
                ' before any specify value is read or written.
                If sourceCustomSpecifyQ.CurrentAnswer.BackendName <> "Daylight Opening (Left to Right, Top to Bottom)" Then
                    sourceDLOAns = sourceCustomSpecifyQ.Answers("Daylight Opening (Left to Right, Top to Bottom)")
                    If sourceDLOAns IsNot Nothing Then
                        SourceGrillePattern.TrackQuestionChange(sourceCustomSpecifyQ, sourceDLOAns, AnsweredBy.CORRECTION)
                    End If
                End If
                Dim targDLOAns As Answer
                If targCustomSpecifyQ.CurrentAnswer.BackendName <> "Daylight Opening (Left to Right, Top to Bottom)" Then
                    targDLOAns = targCustomSpecifyQ.Answers("Daylight Opening (Left to Right, Top to Bottom)")
                    If targDLOAns IsNot Nothing Then
                        TargetGrillePattern.TrackQuestionChange(targCustomSpecifyQ, targDLOAns, AnsweredBy.CORRECTION)
                    End If
                End If

                'Get Number of VIS Vertical Panels
                For x = 1 To targWide
                    Dim tempQ As Question = SourceGlass.Questions("Vertical Specify " & x.ToString)

                    'Break if not visible 
                    If tempQ Is Nothing OrElse Not tempQ.Visible Then
                        Exit For
                    End If
                    sourceNumVertPanels += 1
                Next

                'Get Number of VIS Horizontal Panels
                For x = 1 To targHigh
                    Dim tempQ As Question = SourceGlass.Questions("Horizontal Specify " & x.ToString)

                    'Break if not visible 
                    If tempQ Is Nothing OrElse Not tempQ.Visible Then
                        Exit For
                    End If
                    sourceNumHorzPanels += 1
                Next

                'Set invalid answers
                Select Case MirrorDirection
                    Case MirrorGrilleDirections.Left_To_Right, MirrorGrilleDirections.Right_To_Left
                        'Loop thru vert panels
                        For x = 1 To sourceNumVertPanels
                            Dim sourceVertQ As Question = SourceGlass.Questions("Vertical Specify " & x.ToString)
                            ' Panels are reversed, not shifted: source panel x goes to target
                            ' panel n+1-x. With three visible panels, 1→3, 2→2 and 3→1. Each value
                            ' is copied unchanged because both sides were switched to
                            ' daylight-opening measurement above.
                            Dim targVertQ As Question = TargetGlass.Questions("Vertical Specify " & (sourceNumVertPanels + 1 - x).ToString)

                            'Set Target Q value to be Source Q value measured from other direction
                            If sourceVertQ IsNot Nothing AndAlso targVertQ IsNot Nothing Then
                                TargetGrillePattern.TrackQuestionChange(targVertQ, sourceVertQ.CurrentFloatValue, AnsweredBy.CORRECTION)
                            End If
                        Next

                    ' Rows are reversed the same way as columns: with n rows, source row x goes to
                    ' target row n+1-x.
                    Case MirrorGrilleDirections.Bottom_To_Top, MirrorGrilleDirections.Top_To_Bottom
                        'Loop thru horz panels
                        For x = 1 To sourceNumHorzPanels
                            Dim sourceHorzQ As Question = SourceGlass.Questions("Horizontal Specify " & x.ToString)
                            Dim targHorzQ As Question = TargetGlass.Questions("Horizontal Specify " & (sourceNumHorzPanels + 1 - x).ToString)

                            'Set Target Q value to be Source Q value measured from other direction
                            If sourceHorzQ IsNot Nothing AndAlso targHorzQ IsNot Nothing Then
                                TargetGrillePattern.TrackQuestionChange(targHorzQ, sourceHorzQ.CurrentFloatValue, AnsweredBy.CORRECTION)
                            End If
                        Next
                End Select

                'Reapply Grilles
                TargetGrillePattern.grilleEngine.ApplyGrilles()

                'Restore source/target current answer
                If sourceCurrentAnswer.BackendName <> "Daylight Opening (Left to Right, Top to Bottom)" Then
                    'Return change for source if not default
                    Dim existingSourceAns As Answer = sourceCustomSpecifyQ.Answers(sourceCurrentAnswer.BackendName)
                    If existingSourceAns IsNot Nothing Then
                        SourceGrillePattern.TrackQuestionChange(sourceCustomSpecifyQ, existingSourceAns, AnsweredBy.CORRECTION)
                    End If
                End If
                If targCurrentAnswer.BackendName <> "Daylight Opening (Left to Right, Top to Bottom)" Then
                    'Return change for target if not default
                    Dim existingTargAns As Answer = targCustomSpecifyQ.Answers(targCurrentAnswer.BackendName)
                    If existingTargAns IsNot Nothing Then
                        TargetGrillePattern.TrackQuestionChange(targCustomSpecifyQ, existingTargAns, AnsweredBy.CORRECTION)
                    End If
                End If
            End If
        End If

        ' Always True, so the result of each MirrorGlassQA_* function depends only on
        ' MatchGlassQA.
        Return True
    End Function
#End Region

#Region "Grille Pattern General and Relationship Questions Filtering based on Window Configuration"
    ''' <summary>
    ''' US325
    ''' Checks WindowSet/Window to see if there is a previously selected Grille Application. If So, checks target window to see if the 
    ''' grille app exists for the target window. This function is used for Mirror, Replicate and Apply Prior functionality.
    ''' </summary>
    ''' <param name="SourceWindow">The window whose Grilles are getting mirrored, replicated, or applied.</param>
    ''' <param name="TargetWindow">The window that's getting Grilles mirrored, replicated or applied to it.</param>
    ''' <returns>True/False depending whether target has the grille applications exists or not.</returns>
    ''' <remarks>True/False has to be checked when Mirror, Replicate or Apply Prior is chosen.</remarks>
    Private Function TargetWindowHasGrilleApp(ByVal SourceWindow As AWindow, ByVal TargetWindow As AWindow) As Boolean

        'Get the Grilleapp declared at the WindowSet/Window level 
        Dim sourcegrilleApplication As AGrilleApp = SourceWindow.Grilleapp
        ' No grille app on the source means there is nothing to carry over, so this is treated the
        ' same as the target lacking it.
        If sourcegrilleApplication Is Nothing Then
            Return False
        End If

        'Check to see if Source Grilleapp exists in the target 
        'or is None in target. Returns True/False
        If TargetWindowHasGrilleApp(sourcegrilleApplication, TargetWindow) = False Then
            'Not Found
            Return False
        End If

        'Return Status
        Return True
    End Function

    ''' <summary>
    ''' Given a Source Grilleapp and Target Window, checks to see if the Grilleapp exists in the Target Cached List
    ''' This function is intended to be used when Source/Target are the same window and the SourceWindow has a different
    ''' Grille Application
    ''' </summary>
    ''' <param name="SourceApp">The Grilleapp that you want to check</param>
    ''' <param name="TargetWindow">The target window you want to see if it has the Grilleapp</param>
    ''' <returns>True/False depending on if Grilleapp exists in the Target window's Grilleapp Cached List.</returns>
    ''' <remarks>True/False has to be checked when Mirror, Replicate or Apply Prior is chosen.</remarks>
    Private Function TargetWindowHasGrilleApp(ByVal SourceApp As AGrilleApp, ByVal TargetWindow As AWindow) As Boolean

        Dim targAppName As String = SourceApp.DisplayName
        ' Apps are matched by DisplayName in the target's AllGrilleApps, not by object identity.
        If TargetWindow.AllGrilleApps(targAppName) Is Nothing Then
            'Target window does not have source window's App
            'OK to delete Grilles on target
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    '''US325
    ''' Checks WindowSet/Window to see if there is a previously selected Grille Pattern. If So, checks target window to see if the 
    ''' grille pattern exists for the target window. This function is used for Mirror, Replicate and Apply Prior functionality.
    ''' </summary>
    ''' <param name="SourceWindow">The window whose Grilles are getting mirrored, replicated, or applied.</param>
    ''' <param name="TargetWindow">The window that's getting Grilles mirrored, replicated or applied to it.</param>
    ''' <returns>True/False depending whether target has the grille pattern or not.</returns>
    ''' <remarks>True/False has to be checked when Mirror, Replicate or Apply Prior is chosen.</remarks>
    Private Function TargetWindowHasGrillePattern(ByVal SourceWindow As AWindow, ByVal TargetWindow As AWindow) As Boolean

        'Get the Grillepattern declared at the WindowSet/Window level 
        Dim sourcegrillePattern As AGrillePattern = SourceWindow.Grillepattern
        ' No grille pattern on the source is treated the same as the target lacking it.
        If sourcegrillePattern Is Nothing Then
            Return False
        End If

        'Check to see if Source Grillepattern exists in the target 
        'or is None in target. Returns True/False
        If TargetWindowHasGrillePattern(sourcegrillePattern, TargetWindow) = False Then
            'Not Found
            Return False
        End If

        'Return Status
        Return True
    End Function

    ''' <summary>
    ''' US325
    ''' Given a Source Grillepattern and Target Window, checks to see if the Grillepattern exists in the Target Cached List
    ''' This function is intended to be used when Source/Target are the same window and the SourceWindow has a different
    ''' Grille pattern
    ''' </summary>
    ''' <param name="SourcePattern">The Grillepattern that you want to check</param>
    ''' <param name="TargetWindow">The target window you want to see if it has the GrillePattern</param>
    ''' <returns>True/False depending on if grillepattern exists in the Target window's Grillepattern Cached List.</returns>
    ''' <remarks>True/False has to be checked when Mirror, Replicate or Apply Prior is chosen.</remarks>
    Private Function TargetWindowHasGrillePattern(ByVal SourcePattern As AGrillePattern, ByVal TargetWindow As AWindow) As Boolean

        Dim targPatternName As String = SourcePattern.DisplayName
        ' Patterns are matched by DisplayName in the target's AllGrillePatterns, not by object
        ' identity.
        If TargetWindow.AllGrillePatterns(targPatternName) Is Nothing Then
            'Target window does not have source window's Pattern
            'OK to delete Grilles on target
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' US325
    ''' Checks WindowSet/Window to see if there is a previously selected GA and GP. If So, checks target window to see if both those 
    ''' exist for the target window. This function is used for Mirror, Replicate and Apply Prior functionality.
    ''' </summary>
    ''' <param name="SourceWindow">The window whose Grilles are getting mirrored, replicated, or applied.</param>
    ''' <param name="TargetWindow">The window that's getting Grilles mirrored, replicated or applied to it.</param>
    ''' <returns>True/False depending whether target has both the grille applications and patterrns exists or not.</returns>
    ''' <remarks>True/False has to be checked when Mirror, Replicate or Apply Prior is chosen.</remarks>
    Private Function TargetWindowHasGrilleAppAndPattern(ByVal SourceWindow As AWindow, ByVal TargetWindow As AWindow) As Boolean

        'Get the Grilleapp declared at the Window/WindowSet
        Dim sourcegrilleApplication As AGrilleApp = SourceWindow.Grilleapp
        Dim sourcegrillePattern As AGrillePattern = SourceWindow.Grillepattern

        ' Both the app and the pattern must exist on the target. Or, unlike OrElse, evaluates both
        ' calls even when the first one fails.
        If (Not Me.TargetWindowHasGrilleApp(SourceWindow, TargetWindow) Or Not Me.TargetWindowHasGrillePattern(SourceWindow, TargetWindow)) Then
            Return False
        End If

        Return True
    End Function
#End Region

#Region "Helper Function for Mirror/Replicate/Apply Prior FW"

    ''' <summary>
    ''' For this case, the Namespace and Grille Pattern code does not use a Source and Target window Dictionary Collection
    ''' So, we need to pass in current window and the paired window to this function
    ''' The paired window's Glass should have the same Grille Pattern/Application applied to it
    ''' If we the Source End grilles get mirrored after the paired Window finishes, this should resolve any Best Match common column issues on-the-fly
    ''' </summary>
    ''' <param name="SourceWindow">The current window being configured</param>
    ''' <param name="SourceGlass">The glass on source window that you want to match</param>
    ''' <param name="PairedWindow">The paired window whose glass will be compared to the source glass, for matching application</param>
    ''' <returns>Glass within the paired window whose application should be followed for mirror/replicate/apply prior functionality</returns>
    ''' <remarks>Returns the glass on the paired window whose grille application should be mirrored, replicated or applied</remarks>
    Private Function GetMatchedGlass(ByVal SourceWindow As AWindow, ByVal SourceGlass As Glass, ByVal PairedWindow As AWindow) As Glass
        ' Searches the paired window's whole Glass collection.
        Return GetMatchedGlass(SourceWindow, SourceGlass, PairedWindow, PairedWindow.Glass)
    End Function


    ''' <summary>
    ''' This is useful when the glass count on the paired window is different than the Glass List on the window (which contains all glass
    ''' including hardware resource glass). Previously there was a risk of returning the glass at index 0 of the collection - not much relevance
    ''' in doing so.
    ''' Therefore the additional GlassList parameter has been added and filled with appropriate GlassList, to now return the first glass of type
    ''' in the passed glass list.
    ''' Simply doing a GlassList[0] would not work because multiple types of glasses are placed in a glasslist without any type of sorting
    ''' </summary>
    ''' <param name="SourceWindow">The current window being configured</param>
    ''' <param name="SourceGlass">The glass on source window that you want to match</param>
    ''' <param name="PairedWindow">The paired window whose glass will be compared to the source glass, for matching application</param>
    ''' <param name="PairedGlassList">The paired window's glass list (this also contains resource/hardware glass)</param>
    Private Function GetMatchedGlass(ByVal SourceWindow As AWindow, ByVal SourceGlass As Glass, ByVal PairedWindow As AWindow, ByVal PairedGlassList As GlassList) As Glass
        ' Glass is matched by standard location, and the first paired glass at the same location
        ' is returned.
        Dim sourceGlassLocation As SharedLibrary.GlassLocations = SharedLibrary.GetStandardGlassLocation(SourceWindow, SourceGlass)

        For Each pairedGlass As Glass In PairedGlassList
            If sourceGlassLocation = SharedLibrary.GetStandardGlassLocation(PairedWindow, pairedGlass) Then
                Return pairedGlass
            End If
        Next

        ' GetStandardGlassLocation returned a location that was not found in the PairedGlass collection
        ' Defaulting to the first glass in the collection
        Return PairedGlassList(0)
    End Function

#End Region

#Region "Generic Steps"

    ''' <summary>
    ''' The base class supplies no custom steps and returns Nothing rather than DefaultSteps.
    ''' </summary>
    Public Overridable Function SetupCustomSteps(ByVal oWG As AWindowGroup, ByVal DefaultSteps As StepList) As StepList

        Return Nothing

    End Function
#End Region

#Region "PWS-6145-GCE Data Migration"
    ''' <summary>
    ''' These base IDs are not consulted by GrillePatternIsNone or GrilleAppIsNone, so overriding
    ''' them alone does not change those checks.
    ''' </summary>
    Public Overridable Function GetGrillePatternNoneID() As Integer

        Return 0

    End Function

    Public Overridable Function GetGrilleAppNoneID() As Integer

        Return 0

    End Function

    Public Overridable Function GrillePatternIsNone(ByVal oGP As AGrillePattern) As Boolean

        ' A missing pattern counts as None.
        Dim Status As Boolean = True

        If Not oGP Is Nothing Then

            ' Both 0 and 1000 are treated as None.
            If oGP.GPI = 0 OrElse oGP.GPI = 1000 Then
                Status = True
            Else
                Status = False
            End If

        End If

        Return Status

    End Function

    Public Overridable Function GrilleAppIsNone(ByVal oGA As AGrilleApp) As Boolean

        ' A missing grille app counts as None.
        Dim Status As Boolean = True

        If Not oGA Is Nothing Then

            ' Both 0 and 1000 are treated as None.
            If oGA.GAI = 0 OrElse oGA.GAI = 1000 Then
                Status = True
            Else
                Status = False
            End If

        End If

        Return Status

    End Function

#End Region

#Region "Image"

    ''' <summary>
    ''' Intentionally empty in the base class. Overrides add behaviour.
    ''' </summary>
    Public Overridable Sub WindowAppliedImageChanged(ByVal SourceWindow As AWindow, ByVal e As AppliedImageChangedEventArgs)

        Return

    End Sub

    Public Overridable Sub WindowAppliedImagePathChanged(ByVal SourceWindow As AWindow, ByVal e As AppliedImagePathChangedEventArgs)

    End Sub

#End Region

#Region "Tip-to-Tip"

    ''' <summary>
    ''' The base class supplies no tip-to-tip offsets, so callers receive Nothing at every level.
    ''' </summary>
    Public Overridable Function GetWindowGroupTipToTipOffsetSettings(ByVal SourceWindowGroup As AWindowGroup,
                                                              ByVal TipToTipLayerName As String,
                                                              ByVal TipToTipLayerType As TipToTipTypes) As OffsetSettings
        Return Nothing
    End Function

    Public Overridable Function GetWindowsetTipToTipOffsetSettings(ByVal SourceWindowset As AWindowset,
                                                              ByVal TipToTipLayerName As String,
                                                              ByVal TipToTipLayerType As TipToTipTypes) As OffsetSettings
        Return Nothing
    End Function

    Public Overridable Function GetWindowTipToTipOffsetSettings(ByVal SourceWindow As AWindow,
                                                              ByVal TipToTipLayerName As String,
                                                              ByVal TipToTipLayerType As TipToTipTypes) As OffsetSettings
        Return Nothing
    End Function

#End Region

#Region "Calculated Field"

    Public Overridable Function CalculateArea(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections,
                                          ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single

        ' The final argument is always False in this base implementation.
        Return SharedLibrary.CalculateArea(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, False)

    End Function

    Public Overridable Function CalculateUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections,
                                          ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single

        Return SharedLibrary.CalculateUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)

    End Function

    Public Overridable Function CalculateRadiusUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections,
                                          ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single

         Return SharedLibrary.CalculateRadiusUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)

    End Function

    Public Overridable Function CalculateDiagonal(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections,
                                          ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single

         Return SharedLibrary.CalculateDiagonal(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)

    End Function
    ''' <summary>
    '''  Other calculation method. This is the same as Custom Calculation method from PRP Libary used in PK1RP 
    '''      INC0043389-Need to provide custom calculation option for cabinet vendor functionality US. This code suppose to call the client Library
    '''      There should be a backend name containing word "custom" for sucessful mapping in Wizard
    ''' </summary>
    ''' <param name="BackendName">AnsBackendName</param>
    ''' <remarks>From PRPLibrary, Can be called by PK1RP</remarks>
    Public Overridable Function CalculateOtherCustomCalculation(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections,
                                                     ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single, ByVal BackendName As String) As Single

        ' BackendName is passed through unchanged to select the custom calculation.
        Return SharedLibrary.CalculateOtherCustomCalculation(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, BackendName)

    End Function

#End Region

#Region "Door Vendor Workflow"
    ''' <summary>
    ''' Door Vendor - Check if Call Size is used to set the W/H
    ''' Call Size or standard size doesn't matter for offset settings check
    ''' </summary>
    ''' <param name="NewQuestion">New Change Question</param>
    ''' <param name="OldQuestion">Old Change Question</param>
    ''' <param name="window">Call Size Window</param>
    Public Overridable Sub DoorVendorWF_BeforeWindowQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow)

        'Override in client library for vendor workflow

    End Sub

    ''' <summary>
    ''' This overload does the work. The overload without settings does nothing unless overridden.
    ''' </summary>
    Public Overridable Sub DoorVendorWF_BeforeWindowQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow, ByVal workflowSettings As DimensionWorkflowSettingsTS)

        ' Only acts when the changed question has an offset entry and its current answer is the
        ' exact answer named in that entry.
        If workflowSettings.QuestionOffsets.ContainsKey(NewQuestion.BackendName) AndAlso workflowSettings.QuestionOffsets(NewQuestion.BackendName).AnswerName = NewQuestion.CurrentAnswerBackendName Then

            Dim tipToTipType As TipToTipTypes = Nothing

            If window.ParentWindowset IsNot Nothing Then
                tipToTipType = SharedLibrary.GetTipToTipType(window.ParentWindowset)
            End If

            ' For an enum, Nothing is its zero value. The call-size clearing only runs when the
            ' window has no parent windowset, or when that windowset's tip-to-tip type is the zero
            ' value.
            If tipToTipType = Nothing Then
                Dim painedDimension As Dimension
                Select Case workflowSettings.QuestionOffsets(NewQuestion.BackendName).MeasurementType
                    Case MeasurementTypes.W
                        painedDimension = window.Dimensions.FindByType(MeasurementTypes.CW)

                        ' The call width is left alone when it is missing, unanswered, or its
                        ' answer name contains "custom" in any letter case. Only a standard call
                        ' size is blanked once the width changes.
                        If painedDimension Is Nothing OrElse painedDimension.CurrentAnswer Is Nothing OrElse painedDimension.CurrentAnswer.BackendName.ToLower.Contains("custom") Then
                            Exit Select
                        Else
                            Me.SetDimensionToBlank(window, MeasurementTypes.CW)
                        End If

                    Case MeasurementTypes.H
                        painedDimension = window.Dimensions.FindByType(MeasurementTypes.CH)

                        ' Same rule as the width branch, written as a positive test: only a
                        ' standard, answered call height is blanked.
                        If painedDimension IsNot Nothing AndAlso painedDimension.CurrentAnswer IsNot Nothing AndAlso Not painedDimension.CurrentAnswer.BackendName.ToLower.Contains("custom") Then
                            Me.SetDimensionToBlank(window, MeasurementTypes.CH)
                        End If
                End Select
            End If
        End If

    End Sub

    Private Sub SetDimensionToBlank(sourceWindow As AWindow, dimensionType As MeasurementTypes)
        Dim windowDimension As Dimension = sourceWindow.Dimensions.FindByType(dimensionType)
        If windowDimension IsNot Nothing Then
            Dim visibleAnswer As Answer
            For Each visibleAnswer In windowDimension.Answers.GetVisibleAnswers
                ' Every visible blank answer is applied in turn, so if there are several, the last
                ' one wins. Nothing changes when the dimension has no visible blank answer.
                If visibleAnswer.IsBlankAnswer Then
                    SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(windowDimension, visibleAnswer)
                    ' TargetDimension is set to the dimension's own BackendName each time a blank
                    ' answer is applied.
                    windowDimension.TargetDimension = windowDimension.BackendName
                End If
            Next
        End If
    End Sub

    Private Sub DoorVendorWF_GetCallSizeAnswers(ByVal SourceWindow As AWindow, ByRef CallWidthAnswer As Answer, ByRef CallHeightAnswer As Answer)
        Dim settings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(SourceWindow)

        'Set Call Size Dimension values
        If settings.EDSCallSizeAnswers IsNot Nothing Then
            settings.EDSCallSizeAnswerTryGet(SourceWindow, MeasurementTypes.CW, CallWidthAnswer)
            settings.EDSCallSizeAnswerTryGet(SourceWindow, MeasurementTypes.CH, CallHeightAnswer)
        End If
    End Sub
#End Region

#Region "US 806"

    Public Overridable Sub QuestionCombinationFiltering(params As QACombinationFilterParams)
        ' Pre-sized to the number of combination questions, one entry per question.
        Dim infoToQuestions As New Generic.Dictionary(Of Tuple(Of QAFilteringType, String), Question)(params.Questions.Count())

        If IsValidForCombinationQAFiltering(params, infoToQuestions) Then

            ' The same results list is passed to every per-question filter call.
            Dim results As New LinkedList(Of String())(DataAccess.LookupQAFilteringTable(params.GroupID))

            'Sort order of combination questions based on their filtering order to avoid conflicts
            For Each combinationQInfo As CombinationQuestionInfo In params.Questions.OrderBy(Function(tpl) tpl.QuestionSource).ThenBy(Function(tpl) tpl.QuestionOrder)

                'Filter individual combination question based on its related combination filtering 
                FilterCombinationQuestions(results, infoToQuestions(combinationQInfo.Key), params.Questions.IndexOf(combinationQInfo)) 'PWS-51083 - passing index also to the filtering function which will be used in Relationship Questions filtering

            Next combinationQInfo
        End If

    End Sub

    Public Function IsValidForCombinationQAFiltering(Params As QACombinationFilterParams) As Boolean
        Dim isValid As Boolean = True

        Dim sourceWindow As AWindow = Params.Window
        Dim sourceWrapping As MIREVELWrapping = Params.Wrapping

        Dim shouldValidateWrapping As Boolean = False
        Dim shouldValidateGrilleApp As Boolean = False

        ' Validation continues after a missing window, but the grille app check below is skipped.
        If Params.Window Is Nothing Then
            isValid = False
        End If

        'Should validate GrilleApp or Wrapping?
        For Each item As CombinationQuestionInfo In Params.Questions
            Select Case item.QuestionSource
                Case QAFilteringType.GrilleApp
                    shouldValidateGrilleApp = True
                Case QAFilteringType.Wrapping
                    shouldValidateWrapping = True
            End Select
        Next

        ' A wrapping is only required when at least one combination question comes from the
        ' wrapping.
        If shouldValidateWrapping AndAlso Params.Wrapping Is Nothing Then
            isValid = False
        End If

        ' isValid is tested first so that Params.Window is not dereferenced when it is Nothing.
        If isValid AndAlso shouldValidateGrilleApp Then
            ' Here only GAI 0 makes the grille app unusable. GrilleAppIsNone also treats 1000 as
            ' None.
            If (Params.Window.Grilleapp Is Nothing OrElse Params.Window.Grilleapp.GAI = 0) Then
                isValid = False
            End If
        End If


        Return isValid
    End Function

    ''' <summary>
    ''' Fills infoToQuestions only when the public validation passes. Otherwise the dictionary stays
    ''' empty and the result is False.
    ''' </summary>
    Private Function IsValidForCombinationQAFiltering(params As QACombinationFilterParams, infoToQuestions As Dictionary(Of Tuple(Of QAFilteringType, String), Question)) As Boolean

        'Get a list of questions to be filtered
        If IsValidForCombinationQAFiltering(params) Then
            Dim foundQuestion As Question

            For Each info As CombinationQuestionInfo In params.Questions

                foundQuestion = Nothing

                Select Case info.QuestionSource
                    Case QAFilteringType.Window
                        foundQuestion = params.Window.QuestionGroups.FindQuestion(info.QuestionName)
                    Case QAFilteringType.Wrapping
                        foundQuestion = params.Wrapping.QuestionGroups.FindQuestion(info.QuestionName)
                    Case QAFilteringType.GrilleApp
                        foundQuestion = params.Window.Grilleapp.Questions(info.QuestionName)
                End Select

                ' Questions that are not found are stored as Nothing. Add throws ArgumentException
                ' if two entries in params.Questions share a Key, so keys must be unique.
                infoToQuestions.Add(info.Key, foundQuestion)
            Next

            If infoToQuestions.Values.Where(Function(pred) pred IsNot Nothing).Count() = infoToQuestions.Count() Then
                Return True
            End If

        End If

        Return False
    End Function

#End Region


End Class
