Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports WeltaRia.ARenderControl
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports ZALDETIA.User

Partial Public Class NonCS_WindowsetInitialSetup
    Inherits VSAPKLibrary

#Region "Define PK Names"

#Region "Define Company Specific PK Library"
    ''' <summary>
    ''' Obsolete with error set to True, so any code still referencing these constants fails to
    ''' compile.
    ''' </summary>
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const CompanySpecificPKLibraryName As String = "WindowsetInitialSetup"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const CompanySpecificClassName As String = "WindowsetInitialSetup"
#End Region

#Region "Define PK's in Company Specific PK Library"

#Region "Window Set Initial Setup"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const CSBeforeWindowSetInitializeName As String = "CSBeforeWindowSetInitialize"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const CSAfterWindowSetInitializeName As String = "CSAfterWindowSetInitialize"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const CSBeforeLayoutQuestionChangeName As String = "CSBeforeLayoutQuestionChange"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const CSAfterLayoutQuestionChangeName As String = "CSAfterLayoutQuestionChange"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const CSBeforeWindowSetApplyLayoutChangesName As String = "CSBeforeWindowSetApplyLayoutChanges"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const CSAfterWindowSetApplyLayoutChangesName As String = "CSAfterWindowSetApplyLayoutChanges"
#End Region

#Region "Helper PK Names"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const LayoutQuestionDefaultingName As String = "SetLayoutQuestionDefaults"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const WindowsetDimensionDefaultingName As String = "SetWindowsetDimensionDefaults"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const WindowDimensionDefaultingName As String = "SetWindowDimensionDefaults"
    <Obsolete("This constant is obsolete and no longer used by standard PK scripts. Any custom code using it can instead be updated to use a custom constant.", True)> _
    Public Const WindowQuestionDefaultingName As String = "SetWindowQuestionDefaults"
#End Region

#End Region

#End Region

    Private _CacheResponse As New Hashtable

#Region "SunRoom stuff"

    ''' <summary>
    ''' This creates one wall per Number of Walls, names them from A, sets wall types for Gable
    ''' and Studio, and runs defaulting on each wall.
    ''' </summary>
    Public Overridable Function BuildRoomWalls(ByVal room As ARoom) As Boolean

        'Cache Room Information in room properties
        Dim RoomStyleQuestion As Question = room.RoomQuestions("Room Style")
        If RoomStyleQuestion IsNot Nothing Then
            ' The wall loop below switches on addedWall.Room.RoomStyle, so the style is cached
            ' before any wall is created.
            If RoomStyleQuestion.CurrentAnswer IsNot Nothing Then room.RoomStyle = RoomStyleQuestion.CurrentAnswer.BackendName
        End If

        'Build Walls
        Dim NumberOfWallsQuestion As Question = room.RoomQuestions("Number of Walls")
        If NumberOfWallsQuestion IsNot Nothing Then
            ' Convert.ToInt32 rounds halves to even. A value of 0 or less creates no walls.
            Dim NumberOfWalls As Integer = Convert.ToInt32(NumberOfWallsQuestion.CurrentFloatValue)

            For i As Integer = 1 To NumberOfWalls
                Dim addedWall As AWindowGroup = room.CreateWall(Me.SetWallName(room, i))

                Dim wtDim As Dimension = addedWall.Dimensions("Wall Type")
                If wtDim IsNot Nothing Then
                    Select Case addedWall.Room.RoomStyle
                        Case "Gable"
                            ' Only walls 1 to 3 of a Gable or Studio room get a wall type.
                            ' Other walls and other styles keep their current answer.
                            Select Case i
                                Case 1
                                    wtDim.SetCurrentAnswerAndAnsweredBy(wtDim.Answers("Gable Wall A"), AnsweredBy.System)
                                Case 2
                                    wtDim.SetCurrentAnswerAndAnsweredBy(wtDim.Answers("Gable Wall B"), AnsweredBy.System)
                                Case 3
                                    wtDim.SetCurrentAnswerAndAnsweredBy(wtDim.Answers("Gable Wall C"), AnsweredBy.System)
                            End Select
                        Case "Studio"
                            Select Case i
                                Case 1
                                    wtDim.SetCurrentAnswerAndAnsweredBy(wtDim.Answers("Studio Wall A"), AnsweredBy.System)
                                Case 2
                                    wtDim.SetCurrentAnswerAndAnsweredBy(wtDim.Answers("Studio Wall B"), AnsweredBy.System)
                                Case 3
                                    wtDim.SetCurrentAnswerAndAnsweredBy(wtDim.Answers("Studio Wall C"), AnsweredBy.System)
                            End Select
                    End Select
                    ' Wall Type is locked even when no answer was set above.
                    wtDim.Locked = True
                End If

                'Perform initial defaulting
                SunroomWallDefaulting(addedWall)

            Next
        End If

        ' This returns False when Number Wide of Walls is missing or below 1 and the room has
        ' no walls.
        Return (room.Walls.Count > 0)
    End Function

    Public Overridable Sub SunroomWallDefaulting(ByRef SourceWall As AWindowGroup)

        ' The filtering is looked up by class and function name. Renaming either script breaks
        ' this call.
        LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "WindowGroupSunroomDimensionFiltering", New Object() {SourceWall})

    End Sub

    ''' <summary>
    ''' This maps a 1-based position to a wall letter.
    ''' </summary>
    Public Overridable Function SetWallName(ByVal room As ARoom, ByVal nRoomNumber As Int32) As String
        Dim sWallName As String = String.Empty

        If nRoomNumber > 0 Then
            ' 1 gives "Wall A", 2 gives "Wall B", 3 gives "Wall C". A value of 0 or below
            ' returns an empty string.
            sWallName = "Wall " & Chr(65 + nRoomNumber - 1)
        End If

        Return sWallName
    End Function

    ''' <summary>
    ''' This sets sizing rules on the assigned mull, or only the post's short side when no mull
    ''' is assigned.
    ''' </summary>
    Public Overridable Sub InitializeSunroomPost(ByRef oPostADP As SunroomPostManager, ByRef parentADP As ASunroomGridManager)
        'This function is only called when we are using the sunroom grid ADP. 
        Dim assignedMull As Mull = oPostADP.AssignedMull

        'Set Generic Sunroom Post Sizing Max Rules
        If assignedMull IsNot Nothing Then
            assignedMull.QuestionType = MullQuestionTypes.Incremental

            'Set sunroom post value size 
            assignedMull.MaxValue = 300.0!

            'Assign Min Values based on post mull orientation
            Select Case assignedMull.MullOrientation
                ' Vertical posts set a minimum per shape, and other shapes are left as they
                ' are. Horizontal posts set the width.
                Case MullOrientations.Vertical
                    Select Case oPostADP.Shape
                        Case ExtendedShapes.ArchRad
                            oPostADP.Height = 3.0!
                        Case ExtendedShapes.ArchSeg, ExtendedShapes.ArchElip, ExtendedShapes.Circle
                            'Assumption: segmented arches still have the same minimum width as a sunroom post
                            oPostADP.ShortSide = 3.0!
                    End Select
                Case MullOrientations.Horizontal
                    oPostADP.Width = 3.0!
            End Select

            ' This sync runs only when a mull is assigned. The Else branch sets ShortSide on
            ' the post alone.
            oPostADP.SyncToAssigned()
        Else
            oPostADP.ShortSide = 3.0!
        End If
    End Sub

    Public Overridable Function BreaksSunroomFloorBar(ByRef windowset As AWindowset) As Boolean
        ' This returns False for every windowset. Overrides can change it.
        Return False
    End Function

    ''' <summary>
    ''' nPriority is ByRef and is also returned. Forced width or height equations get 10000, and
    ''' any other equation returns the caller's value unchanged.
    ''' </summary>
    Public Overridable Function GetADPEquationOrder(ByVal ParentADP As ASunroomGridManager, ByVal ADP As AAdvacnedDrawingParametric, ByVal EquationType As ADPEquation.ADPEquationType, ByRef nPriority As Integer) As Integer
        'Set heights/widths as highest priority. 
        If EquationType = ADPEquation.ADPEquationType.Width AndAlso ADP.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) = MeasurementSizingMethods.Forced Then
            nPriority = 10000
        End If
        If EquationType = ADPEquation.ADPEquationType.Height AndAlso ADP.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) = MeasurementSizingMethods.Forced Then
            nPriority = 10000
        End If

        Return nPriority
    End Function

    Public Overridable Sub BeforeRebuildWindowGroup(ByRef Params As BeforeRebuildWindowGroupParameters)

    End Sub

    Public Overridable Sub AfterRebuildWindowGroup(ByRef Params As AfterRebuildWindowGroupParameters)

        If Params.WindowGroup IsNot Nothing Then
            Dim parentADP As ASunroomGridManager = TryCast(Params.WindowGroup.ADP, ASunroomGridManager)

            If parentADP IsNot Nothing Then
                ' Only a sunroom grid ADP is reinitialized after a rebuild. Other ADP types
                ' are left alone.
                parentADP.Initialize()
            End If

        End If

    End Sub
#End Region

#Region "Sync Windowset Data"
    ''' <summary>
    ''' This carries the TipToTip measurement type from source to target before the sync.
    ''' </summary>
    Public Overridable Sub BeforeSyncWindowSetData(ByVal Params As SyncWindowSetDataParameters)
        'We need to make sure we copy over the TipToTip measurement type to the target windowset (e.g. wedge in a curve)
        If Params.TargetWindowset IsNot Nothing AndAlso Params.SourceWindowset IsNot Nothing Then
            Dim sourceDim As Dimension = Params.SourceWindowset.Dimensions("TipToTip Measurement Type")
            If sourceDim IsNot Nothing Then
                'we want to set the value on the windowset
                If sourceDim.Visible OrElse sourceDim.CommonLogicValue = CommonLogicValues.Visible Then
                    Dim targetDim As Dimension = Params.TargetWindowset.Dimensions("TipToTip Measurement Type")
                    Dim sourceAnswer As Answer = sourceDim.CurrentAnswer
                    If targetDim IsNot Nothing AndAlso sourceAnswer IsNot Nothing Then
                        ' The loop does not stop at a match, so with duplicate backend names
                        ' the last match wins.
                        For Each targetAnswer As Answer In targetDim.Answers
                            If targetAnswer.BackendName = sourceAnswer.BackendName Then
                                targetDim.SetCurrentAnswerAndAnsweredBy(targetAnswer, AnsweredBy.System)
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Public Overridable Sub AfterSyncWindowSetData(ByVal Params As SyncWindowSetDataParameters)
        If Params.TargetWindowset.ProductConfiguration = ProductConfigurations.CornerWindowSet Then
            Dim sourceNumberWide As Integer = Params.SourceWindowset.NumberWide
            Dim targetNumberWide As Integer = Params.TargetWindowset.NumberWide
            ' Corner mulls are reinitialized only when source and target number wide differ.
            If sourceNumberWide <> targetNumberWide Then
                'corner unit number wide changed, need to reinitialize mull ADPs
                For Each targetmull As Mull In Params.TargetWindowset.mulls
                    SharedLibrary.InitializeCornerUnitMulls(targetmull, Params.TargetWindowset.ParentWindowGroup, Params.TargetWindowset)
                Next
            End If
        End If

    End Sub
#End Region

#Region "Override Series Change Mapping"
    Public Overridable Sub OverrideSeriesChangeMapping(ByVal args As OverrideSeriesChangeMappingParameters)

    End Sub
#End Region

#Region "Windowset Initial Setup"

    ''' <summary>
    ''' This fixes facing for the shape, answers the layout questions, and filters Number Wide
    ''' by configuration. It then decides which Number Wide question shows before defaulting and
    ''' transom filtering.
    ''' </summary>
    Public Overridable Sub BeforeWindowSetInitialize(ByVal windowset As AWindowset)
        'We want to ensure that we have a good facing on our windowset for our shape (e.g. transom above door should not be facing left
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetInitialize>")

        'When either:
        '       a) electing windows from the CUI, or
        '       b) defaulting it from the Load> Apply Window Group from Windowset  command
        'facing maybe left as her inside to begin with. If it is we need to change it to being left as her outside. 

        Select Case windowset.Shape

            ' These shapes accept only right-handed facing, which is set as answered by Logic.
            Case WindowTypes.Arch, WindowTypes.CurveOfArch, WindowTypes.Transom, WindowTypes.Triangle, WindowTypes.Hexagon, WindowTypes.ArchQtrCirc, _
                WindowTypes.ArchSeg, WindowTypes.Pentagon, WindowTypes.Gothic, WindowTypes.HalfOctagon, WindowTypes.QuarterArchPent, WindowTypes.QuarterArchHex, _
                WindowTypes.ThirdArchLHex, WindowTypes.ThirdArchLPent, WindowTypes.QuarterArchOct, WindowTypes.PentagonTransom, WindowTypes.ThirdArchLOct, _
                WindowTypes.QtrArchOctUpLeft

                If windowset.Facing <> FacingTypes.RightHanded Then 'is set to left as inside
                    windowset.SetFacingAndFacingAnsweredBy(FacingTypes.RightHanded, AnsweredBy.Logic)
                    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetInitialize>  Forced windowset facing to " & windowset.Facing.ToString & ".  This is because the shape of the windowset did not support the default facing assigned to it.", "", StatusErrorLevels.Warning)

                End If

            ' These shapes accept only left-handed facing. Here the facing is set as answered
            ' by System, unlike the case above.
            Case WindowTypes.LeanoverCircle, WindowTypes.Wedge, WindowTypes.PentagonCornerIn, WindowTypes.PentagonCornerOut, WindowTypes.HexCornerIn, WindowTypes.SidelightFixed, WindowTypes.CloverLeaf, _
                WindowTypes.OctCornerIn, WindowTypes.HexCornerOut, WindowTypes.OctCornerOut, WindowTypes.Circle, WindowTypes.TPWedge

                'only can be left, error!  reset facing to left
                If windowset.Facing = FacingTypes.RightHanded Then 'is set to left as inside
                    windowset.SetFacingAndFacingAnsweredBy(FacingTypes.LeftHanded, AnsweredBy.System)
                    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetInitialize>  Forced windowset facing to " & windowset.Facing.ToString & ".  This is because the shape of the windowset did not support the default facing assigned to it.", "", StatusErrorLevels.Warning)

                End If

        End Select

        'Always set current answer on initial code load
        For Each layoutquestion As Question In windowset.LayoutQuestions
            If layoutquestion.QuestionType = QuestionTypes.Simple OrElse layoutquestion.QuestionType = QuestionTypes.StringFormat Then
                If layoutquestion.Answers.Count > 0 Then
                    'Desc: Check to see if the apply unanswered instead of default answer configur. setting is set to true.  
                    'This checking logic was written and placed here because we ran into a customer specific defaulting issue.  
                    '(i.e. Just one workflow template had a randomly default answer which we did not want, it should have been left as unanswered.)

                    Dim appConfig As ParadigmPlusAppConfig = TryCast(Me.ParadigmPlusAppConfig, ParadigmPlusAppConfig)

                    ' When TrySetDefaultAnswer returns False, Answers(0) is applied whatever
                    ' its visibility. If the config is not a ParadigmPlusAppConfig, False is
                    ' passed in.
                    If layoutquestion.TrySetDefaultAnswer(Not appConfig Is Nothing AndAlso appConfig.ApplyUnansweredInsteadOfDefaultAnswer) = False Then
                        layoutquestion.SetCurrentAnswerAndAnsweredBy(layoutquestion.Answers(0), AnsweredBy.System)
                    End If

                End If
            End If
        Next

        If Not IsNothing(windowset.LayoutQuestions("Custom Number Wide")) AndAlso Not IsNothing(windowset.LayoutQuestions("Number Wide")) Then
            ' Custom Number Wide starts out mirroring Number Wide. Without a Number Wide
            ' question it is set to 1.
            windowset.LayoutQuestions("Custom Number Wide").SetCurrentFloatValueAndAnsweredBy(windowset.LayoutQuestions("Number Wide").CurrentFloatValue, AnsweredBy.System)
        ElseIf Not IsNothing(windowset.LayoutQuestions("Custom Number Wide")) AndAlso IsNothing(windowset.LayoutQuestions("Number Wide")) Then
            windowset.LayoutQuestions("Custom Number Wide").SetCurrentFloatValueAndAnsweredBy(1, AnsweredBy.System)
        End If

        If Not IsNothing(windowset.LayoutQuestions("Number Wide")) Then
            'Check to see if standard number wide list needs to be fitlered in as part of R12 I44 Stacked Bay/Windowset Requirements
            'Determine the minimum number wide logic based on the product configuration type
            Dim MinNumberWide As Integer = 0
            ' Configurations not listed keep a minimum of 0, so no answer is hidden. For
            ' StackedBay, answers 1 and 2 are hidden and 3 and up stay.
            Select Case windowset.ProductConfiguration
                Case ProductConfigurations.StackedBay
                    'Set only the last two answers to be visible in the grid
                    MinNumberWide = 3
                Case ProductConfigurations.UnitStackWindowSet
                    'Set only the last two answers to be visible in the grid
                    MinNumberWide = 4
                Case ProductConfigurations.RowBay
                    'Set only the last two answers to be visible in the grid
                    MinNumberWide = 2
                Case ProductConfigurations.RowWindowSet
                    'Set only the last three answers to be visible in the grid
                    MinNumberWide = 3
                Case ProductConfigurations.RowUnitStack
                    'Set only the last four answers to be visible in grid
                    MinNumberWide = 4
                Case ProductConfigurations.CornerWindowSet
                    'We only want to show one answer for a corner window set??
                    MinNumberWide = 1
            End Select

            For Each nwAnswer As Answer In windowset.LayoutQuestions("Number Wide").Answers
                ' Blank answers are never hidden here. This loop only hides answers and never
                ' makes one visible again.
                If Not nwAnswer.IsBlankAnswer AndAlso nwAnswer.FloatValue < MinNumberWide Then
                    'we don't want to see this answer record for this product configuration type - update visible logic
                    nwAnswer.Visible = False
                    StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetInitialize>  Standard Number Wide option of " & nwAnswer.FloatValue.ToString & " is less than the minimum specified for this configuration type (Min = " & MinNumberWide.ToString & ")", "", StatusErrorLevels.Warning)

                End If
            Next

            'Check to see if the current answer is still valid, if not, reset to default, if no default, remove current answer
            SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(windowset.LayoutQuestions("Number Wide"), DataAccess.IsNomenclatureBrand)
        End If

        'Now perform shared windowset filtering rules
        SharedLibrary.QnAHelpers.ApplyStandardFilteringToAllQuestions(windowset.LayoutQuestions, Nothing)

        'Hide questions that are no longer appropriate

        If Not IsNothing(windowset.LayoutQuestions("Number Wide")) And Not IsNothing(windowset.LayoutQuestions("Custom Number Wide")) Then
            ' This check runs after ApplyStandardFilteringToAllQuestions, so the count
            ' reflects both the minimum number wide hiding and the shared filtering.
            If windowset.LayoutQuestions("Number Wide").VisibleAnswerCount <= 0 Then
                'Hide the standard Number Wide question
                windowset.LayoutQuestions("Number Wide").Visible = False
                'Show the Custom Number Wide question
                windowset.LayoutQuestions("Custom Number Wide").Visible = True
                StatusLogging.WriteSimpleLogMessage("<BeforeWindowSetInitialize>  No standard number wide answers available, showing only custom number wide question.", "", StatusErrorLevels.Warning)
            ElseIf SharedLibrary.QnAHelpers.GetCurrentAnswersName(windowset.LayoutQuestions("Number Wide"), SharedLibrary.NameTypes.BackendName) = "Custom" Then
                'Show the Custom Number Wide question
                windowset.LayoutQuestions("Custom Number Wide").Visible = True
            End If
        End If

        'Perform any defaulting
        LayoutQuestionDefaulting(windowset)

        ' Transom filtering runs last, after defaulting has set the answers.
        EdsAdpTransomFiltering(windowset)

    End Sub

    Public Overridable Sub AfterWindowSetInitialize(ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<AfterWindowSetInitialize>")
        'Logic to turn On or Off Windowset Query record in grid CTRL Q or F5 prior to neing displayed
        Dim nLayoutQuestionCount As Boolean = False

        For Each lq As Question In windowset.LayoutQuestions
            If lq.Visible AndAlso Not lq.Locked Then
                Select Case lq.QuestionType
                    Case QuestionTypes.SimpleGroup, QuestionTypes.SimpleGroupDropDown
                        nLayoutQuestionCount = True
                    Case QuestionTypes.Simple, QuestionTypes.StringFormat
                        If lq.IsNotAnswered(True) Then
                            'If its not answered it will have a blank answer, so we have more than 1 available answer
                            nLayoutQuestionCount = True
                        Else
                            ' A question whose current answer is set counts only if it has at
                            ' least two visible non-blank answers. A single visible answer
                            ' offers no choice.
                            Dim bFoundAnswer As Boolean = False
                            For Each answer As Answer In lq.Answers
                                If answer.Visible AndAlso Not answer.IsBlankAnswer Then
                                    If bFoundAnswer Then
                                        nLayoutQuestionCount = True
                                        Exit For
                                    Else
                                        bFoundAnswer = True
                                    End If
                                End If
                            Next
                        End If

                End Select
                If nLayoutQuestionCount Then
                    Exit For
                End If
            End If
        Next

        windowset.ShowLayoutQuestions = nLayoutQuestionCount
    End Sub

    Public Overridable Sub AfterConfigurationLoaded(ByVal SourceCommon As MIREVELCommon)

        For Each ws As AWindowset In SourceCommon.WindowSets

            Dim lookquestion As Question = ws.LayoutQuestions("Looks")

            If lookquestion IsNot Nothing AndAlso lookquestion.CurrentAnswer IsNot Nothing Then
                ' The look is reloaded from the ID of the Looks answer. The windowset is
                ' refilled only when that look is a PkLook.
                ws.Look = DataAccess.LoadLook(lookquestion.CurrentAnswer.ID)
                Dim newpklook As PkLook = TryCast(ws.Look, PkLook)
                If newpklook IsNot Nothing Then
                    newpklook.FillLookFromWindowset(ws, False)
                    ws.FillWindowsWrap()
                End If
            End If

        Next

    End Sub

#End Region

    Private Sub SetupEdsAdp(ByVal wg As AWindowGroup)

        If wg Is Nothing Then Return

        ' Initialization may still leave ADP as Nothing, so the check below repeats the test.
        If wg.ADP Is Nothing Then InitializeWindowGroupAdp(wg)

        If wg.ADP IsNot Nothing Then

            ' Children come first. Mull and window ADPs are created, then each windowset ADP
            ' is synced and recalculated, and the group ADP is recalculated last.
            For Each mull As Mull In wg.mulls
                If mull.ADP Is Nothing Then
                    SetupMullADP(mull, wg)
                End If
            Next

            For Each ws As AWindowset In wg.WindowSets
                If ws.ADP Is Nothing Then InitializeWindowsetAdp(ws)
                Dim wsADP As AAdvacnedDrawingParametric = TryCast(ws.ADP, AAdvacnedDrawingParametric)
                If wsADP IsNot Nothing Then
                    For Each win As AWindow In ws.Windows
                        If win.ADP Is Nothing Then
                            InitializeWindowAdp(win)
                        End If
                    Next
                    If wsADP.SyncingEnabled Then
                        wsADP.SyncFromAssigned()
                    End If
                    wsADP.Recalculate()
                End If
            Next

            Dim wgADP As AAdvacnedDrawingParametric = TryCast(wg.ADP, AAdvacnedDrawingParametric)
            If wgADP IsNot Nothing Then
                If wgADP.SyncingEnabled Then
                    wgADP.SyncFromAssigned()
                End If
                wgADP.Recalculate()
            End If

        End If

    End Sub

#Region "Layout Question Change"

    Public Overridable Sub BeforeLayoutQuestionChange(ByVal windowset As AWindowset, ByVal question As Question, ByVal tempquestion As Question)
        StatusLogging.WriteSimpleLogMessage("<BeforeLayoutQuestionChange>", SharedLibrary.StatusReportingHelpers.GenerateQuestionChangeReport(question, tempquestion))
        Dim showcustomnwatt As Boolean = False
        ' -1 means Number Wide is missing or unanswered. Only values above 0 are copied into
        ' Custom Number Wide or used by the transom rule.
        Dim numWide As Integer = -1
        Dim standardTransomWallNumberWideQuestion As Question = Nothing
        'Does the configuration have a standard number wide question?
        If Not IsNothing(windowset.LayoutQuestions("Number Wide")) Then
            If Not IsNothing(windowset.LayoutQuestions("Number Wide").CurrentAnswer) Then
                'Get current answers value and set Custom Number Wide question to be the same value
                numWide = Convert.ToInt32(windowset.LayoutQuestions("Number Wide").CurrentAnswer.FloatValue)
                If windowset.LayoutQuestions("Number Wide").Answers.VisibleAnswerCount <= 0 Or _
                    windowset.LayoutQuestions("Number Wide").CurrentAnswer.BackendName = "Custom" Then
                    'Check to see if a number be was not assigned OR if the number wide question has no visible answers, 
                    'OR the current answer is "Custom"
                    'Need to show the custom number wide question
                    showcustomnwatt = True
                End If
            Else
                'Standard Number Wide question has no current answer
                showcustomnwatt = True
            End If

        End If

        If Not IsNothing(windowset.LayoutQuestions("Custom Number Wide")) Then
            ' Visibility is recomputed on every change. Without a Number Wide question, Custom
            ' Number Wide is hidden.
            windowset.LayoutQuestions("Custom Number Wide").Visible = showcustomnwatt
            If numWide > 0 Then
                'Set Custom Number Wide Value
                windowset.LayoutQuestions("Custom Number Wide").SetCurrentFloatValueAndAnsweredBy(CSng(numWide), AnsweredBy.System)
            End If
        End If

        'Logic to define damaged window group transom count.
        'Minimum logic for all GW types should be :  Transom Count = number of panels or lites - 4

        'DEPENDENCY--- if the script name changes, then this section of code will need to be updated!

        If Not IsNothing(windowset.LayoutQuestions("Garden Window Transom Count")) Then

            ' The transom count must stay at least 3 below numWide. With numWide 6 and a count
            ' of 4 the gap is 2, so the count becomes 3. With numWide 3 or less, numWide - 3
            ' is not positive, so the count becomes 1. This runs on every layout change, not
            ' only when Number Wide changes.
            If numWide > 0 AndAlso (numWide - windowset.LayoutQuestions("Garden Window Transom Count").CurrentFloatValue) < 3 Then

                'if the difference between the num wide and transom count answers is less than 3 move the answer to a min ok value.
                If (numWide - 3) > 0 Then

                    windowset.LayoutQuestions("Garden Window Transom Count").SetCurrentFloatValueAndAnsweredBy(CSng(numWide - 3), AnsweredBy.System)

                Else

                    windowset.LayoutQuestions("Garden Window Transom Count").SetCurrentFloatValueAndAnsweredBy(CSng(1), AnsweredBy.System)

                End If


            End If

        End If


        'DEPENDENCY--- if the script name changes, then this section of code will need to be updated!
        If question.BackendName = "Number Wide" Then

            ' Sky Wall Transom Count is filtered only when the question that changed is Number
            ' Wide.
            standardTransomWallNumberWideQuestion = windowset.LayoutQuestions("Sky Wall Transom Count")

            If standardTransomWallNumberWideQuestion IsNot Nothing Then
                For Each answer As Answer In standardTransomWallNumberWideQuestion.Answers
                    ' Only the answer 1 and the answer equal to the value on question stay
                    ' visible. If the value is 4, answers 1 and 4 are visible and all others
                    ' are hidden.
                    answer.Visible = answer.FloatValue = 1.0! OrElse answer.FloatValue = question.CurrentFloatValue
                Next

                ' The question is shown only when more than one answer is left visible. If the
                ' value is 1, or no answer matches it, the question is hidden.
                standardTransomWallNumberWideQuestion.Visible = (standardTransomWallNumberWideQuestion.VisibleAnswerCount > 1)

                ' Whenever the value on question differs from tempquestion, the question is
                ' shown regardless of how many answers are visible.
                If question.CurrentFloatValue <> tempquestion.CurrentFloatValue Then

                    standardTransomWallNumberWideQuestion.Visible = True

                End If
            End If

        End If

        ' Transom filtering runs again after every layout question change.
        EdsAdpTransomFiltering(windowset)
    End Sub

    Public Overridable Sub AfterLayoutQuestionChange(ByVal windowset As AWindowset, ByVal question As Question, ByVal tempquestion As Question)
        StatusLogging.WriteSimpleLogMessage("<AfterLayoutQuestionChange>")
        'Take the layout question change and set window set property for network transactions to save changes made in the grid
        If Not IsNothing(windowset.LayoutQuestions("Custom Number Wide")) Then
            ' NumberWide is taken from Custom Number Wide, which BeforeLayoutQuestionChange
            ' keeps in step with Number Wide. A value of 0 or below gives 1, and without that
            ' question NumberWide is left unchanged.
            If windowset.LayoutQuestions("Custom Number Wide").CurrentFloatValue > 0 Then
                windowset.NumberWide = Convert.ToInt32(windowset.LayoutQuestions("Custom Number Wide").CurrentFloatValue)
            Else
                windowset.NumberWide = 1
            End If
        End If
    End Sub

#End Region
End Class
