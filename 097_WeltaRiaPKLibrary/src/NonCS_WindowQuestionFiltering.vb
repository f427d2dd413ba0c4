' Supplies the overridable hooks that run before and after question changes on rooms, windows,
' wrappings, grille apps and grille patterns, and after grilles are applied. Before hooks log the
' change and then adjust dependent objects: a window resyncs its drawing, runs door and workflow
' logic and validates its windowset, while a wrapping realigns mulls and validates. After a grille
' app question changes, its questions are validated and filtered, and only then are bar thickness,
' minimum distance and offsets read back from them. After grilles are applied, a drawing may be
' recalculated and the grilles reapplied, with the nesting depth and final-pass state kept in
' custom properties on the grille engine. A per-window pass then gives glass questions common
' descriptors.
Option Explicit On
Imports System.Runtime.InteropServices
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports System.Collections.Generic
Imports ZALDETIA.CommonLibrary.ZALDETIAAdvacnedDrawingHelper
Imports ZALDETIA.CommonLibrary.ZALDETIACommonHelper
Imports WeltaRia.PKLibrary.NonCS_CommonConstants


Partial Public Class NonCS_WindowQuestionFiltering
   Inherits VSAPKLibrary

   Public Const CompanySpecificPKLibraryName As String = "WindowQuestionFiltering"
   Public Const CompanySpecificClassName As String = "WindowQuestionFiltering"  'name of the api class
   Public Const ParadigmZeroPKLibraryName As String = "ParadigmZeroFiltering"
   Public Const ParadigmZeroClassName As String = "ParadigmZeroFiltering"  'name of class in file name

   ''' <summary>
   ''' These two strings match the names of the before and after window question-change methods in
   ''' this class.
   ''' </summary>
   Public Const CSBeforeWindowQuestionChangeLogicName As String = "CSBeforeWindowQuestionChangeLogic"
   Public Const CSAfterWindowQuestionChangeLogicName As String = "CSAfterWindowQuestionChangeLogic"

   Protected GetADPShapeFromAnswerExtendedShapesMapping As Dictionary(Of String, ExtendedShapes)

   ''' <summary>
   ''' Takes three placeholders for the name, the old value and the new value; for example,
   ''' arguments Width, 24 and 30 give "Width changed: 24 -&gt; 30".
   ''' </summary>
   Private Const SnRTraceInfoFormat As String = "{0} changed: {1} -> {2}"

   Public Overridable Sub BeforeRoomQuestionsDisplayed(ByVal room As ARoom)
      StatusLogging.WriteSimpleLogMessage("<BeforeRoomQuestionsDisplayed>")
   End Sub

   Public Overridable Sub BeforeGrillesApplied(ByVal SourceEngine As AGrilleEngine)

   End Sub

   ''' <summary>
   ''' The base version adds no fields. It makes sure the caller gets a non-null dictionary back
   ''' through ByRef and reports whether that dictionary holds entries, so a fresh dictionary
   ''' returns False and one the caller already filled returns True.
   ''' </summary>
   Public Overridable Function NFRCFieldSettingDynamic(ByVal SourceWindow As AWindow, ByRef oDictionary As Dictionary(Of NFRCFields, NFRCFieldInfo)) As Boolean
      'This is the dynamic version.  The existing NFRCFieldSetting function is the non dynamic version.
      If oDictionary Is Nothing Then oDictionary = New Dictionary(Of NFRCFields, NFRCFieldInfo)
      Return (oDictionary.Count > 0)
   End Function

   ''' <summary>
   ''' Follows the same contract as the dynamic version, but each NFRC field maps to a plain string
   ''' value.
   ''' </summary>
   Public Overridable Function NFRCFieldSetting(ByVal SourceWindow As AWindow, ByRef oDictionary As Dictionary(Of NFRCFields, String)) As Boolean
      If oDictionary Is Nothing Then oDictionary = New Dictionary(Of NFRCFields, String)
      Return (oDictionary.Count > 0)
   End Function

   Public Overridable Sub BeforeRoomQuestionChange(ByVal Room As ARoom, ByVal NewQuestion As Question, ByVal OldQuestion As Question)
      ' NewQuestion must not be Nothing, because its BackendName is read to build the log line;
      ' both questions go to the change report.
      StatusLogging.WriteSimpleLogMessage("<BeforeRoomQuestionChange>  Running through question change logic for question """ & NewQuestion.BackendName & """ on Room.", StatusReportingHelpers.GenerateQuestionChangeReport(NewQuestion, OldQuestion))
   End Sub

   Public Overridable Sub AfterRoomQuestionChange(ByVal Room As ARoom, ByVal NewQuestion As Question, ByVal OldQuestion As Question)
      StatusLogging.WriteSimpleLogMessage("<AfterRoomQuestionChange>  Running through question change logic for question """ & NewQuestion.BackendName & """ on Room.", StatusReportingHelpers.GenerateQuestionChangeReport(NewQuestion, OldQuestion))
   End Sub

   ''' <summary>
   ''' Runs on a window before the question change settles, in this order: log, drawing sync,
   ''' product-type logic, windowset validation, then workflow-specific logic.
   ''' </summary>
   Public Overridable Sub BeforeWindowQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow)
      'pre backend name change on this question
      StatusLogging.WriteSimpleLogMessage("<BeforeWindowQuestionChangeLogic>  Running through question change logic for question """ & _
                                          NewQuestion.BackendName & """ on WID" & window.WID & ".", _
                                          StatusReportingHelpers.GenerateQuestionChangeReport(NewQuestion, OldQuestion))



      ' apply any system changes to do with answer change 
      If window.ADP IsNot Nothing Then
         ' AndAlso means no sync is attempted while syncing is disabled. The drawing is
         ' recalculated only when the sync attempt for this question returns True.
         If CType(window.ADP, AAdvacnedDrawingParametric).SyncingEnabled AndAlso CType(window.ADP, AAdvacnedDrawingParametric).AttemptSyncFromAssignedOnQuestionChanged(NewQuestion) Then
            CType(window.ADP, AAdvacnedDrawingParametric).Recalculate()
         End If
      End If

      'Moved the pattern type logic within the ADP questions to determine its state
      Select Case window.ProductType
         ' Door-style products, including sliding stile-rail, French patio, bifold patio and
         ' three-door bifold, get extra stile and rail handling before validation.
         Case ProductTypes.Door, ProductTypes.SlidingStileRail, ProductTypes.FrenchPatio, ProductTypes.BifoldPatio, ProductTypes.Bifold3Door
            BeforeStileRailDoorQuestionChangeLogic(NewQuestion, OldQuestion, window)
      End Select
      ' Windowset validation runs only for a window that belongs to a windowset; a stand-alone
      ' window skips it.
      If Not IsNothing(window.ParentWindowset) Then
         WindowFilterValidateLoop(window)
      End If
      'DoorVendor
      Dim winWF As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(window)
      ' Workflow settings are read per window. Only the door vendor workflow adds logic here;
      ' every other workflow falls through and nothing is done.
      Select Case winWF.CurrentWorkFlow
         Case DimensionWorkflowSettingsTS.WorkflowTypes.DoorVendor
            DoorVendorWF_BeforeWindowQuestionChangeLogic(NewQuestion, OldQuestion, window, winWF)

      End Select
   End Sub

   ''' <summary>
   ''' Only logs. Unlike the before hook, it passes no change report.
   ''' </summary>
   Public Overridable Sub AfterWindowQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal window As AWindow)
      StatusLogging.WriteSimpleLogMessage("<AfterWindowQuestionChangeLogic>  Running through question change logic for question """ & _
                                 NewQuestion.BackendName & """ on WID" & window.WID & ".")

   End Sub


   Public Overridable Sub BeforeWrappingQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal wrapping As MIREVELWrapping)
      StatusLogging.WriteSimpleLogMessage("<BeforeWrappingQuestionChangeLogic>  Running through question change logic for question """ & _
                                          NewQuestion.BackendName & """ on WRAP" & wrapping.WrapID & ".", _
                                          StatusReportingHelpers.GenerateQuestionChangeReport(NewQuestion, OldQuestion))

      Dim group As AWindowGroup
      Dim mull As MullWindowGroups
      ' In the sun room configurator, and only when the wrapping has at least one windowset, each
      ' mull window group of the first windowset's parent group is set from that group's mulls
      ' before validation.
      If LibraryObject.InSunRoomConfigurator AndAlso _
         wrapping.WindowSets.Count > 0 Then
         group = wrapping.WindowSets(0).ParentWindowGroup
         If Not group Is Nothing AndAlso group.mullWindowGroups.Count > 0 Then
            For Each mull In group.mullWindowGroups
               mull.Mulls = group.mulls
            Next
         End If
      End If
      ' Validation runs for every wrapping, whether or not the mull step above applied.
      WrapFilterValidateLoop(wrapping)
   End Sub
   Public Overridable Sub AfterWrappingQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal wrapping As MIREVELWrapping)
      Dim calcWindowSetDimens As Boolean
      StatusLogging.WriteSimpleLogMessage("<AfterWrappingQuestionChangeLogic>  Running through question change logic for question """ & _
                                 NewQuestion.BackendName & """ on WRAP" & wrapping.WrapID & ".")

      calcWindowSetDimens = True

      Dim no_set As AWindowset
      Dim newgroup As AWindowGroup
      Dim newset As AWindowset


      If (calcWindowSetDimens) Then
         'A change in this Q&A Value has caused a window to be removed, so fill all windowsets again.
         For Each no_set In wrapping.WindowSets
            ' Windowsets are refilled only when the wrapping has a library object. Each refill is
            ' bracketed by the before and after hooks, so overrides see the set on both sides of
            ' FillWindows.
            If Not IsNothing(wrapping.LibraryObject) Then
               wrapping.LibraryObject.BeforeWindowSetFillWindows(no_set)
               no_set.FillWindows()
               wrapping.LibraryObject.AfterWindowSetFillWindows(no_set)
            End If
         Next
      Else
         'Recalculate Windowset Demensions.
         If wrapping.WindowSets.Count Then
            If Not wrapping.WindowSets(0).ParentWindowGroup Is Nothing Then
               newgroup = wrapping.WindowSets(0).ParentWindowGroup
               If newgroup.TipToTipVisible Then
                  'Recalculate Windowgroup Demensions.
                  LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "StandardWindowGroupDimensionFiltering", New Object() {newgroup})
               End If
            End If
         End If
         For Each newset In wrapping.WindowSets
            If newset.TipToTipVisible Then
               LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "StandardWindowsetDimensionFiltering", New Object() {newset})
            End If
         Next
      End If


   End Sub


   Public Overridable Sub BeforeGrilleAppQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal grilleapp As AGrilleApp)
      StatusLogging.WriteSimpleLogMessage("<BeforeGrilleAppQuestionChangeLogic>  Running through question change logic for question """ & _
                               NewQuestion.BackendName & """ on GAI" & grilleapp.GAI & ".", _
                               StatusReportingHelpers.GenerateQuestionChangeReport(NewQuestion, OldQuestion))
      RunGrilleAppQuestionFiltering(grilleapp)
   End Sub

   Public Overridable Sub AfterGrilleAppQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal grilleapp As AGrilleApp)
      StatusLogging.WriteSimpleLogMessage("<AfterGrilleAppQuestionChangeLogic>  Running through question change logic for question """ & _
                                                   NewQuestion.BackendName & """ on GAI" & grilleapp.GAI & ".")

      ' Order matters here. Custom settings run first, then validation and standard filtering of
      ' all grille app questions, and only then the three setters. The setters read the questions'
      ' current answers, so they pick up the filtered values.
      GrilleAppQuestionSetting(grilleapp)
      QnAHelpers.ValidateAllQuestions(grilleapp, grilleapp.Questions)
      QnAHelpers.ApplyStandardFilteringToAllQuestions(grilleapp)
      SetGrilleAppBarThickness(grilleapp)
      SetGrilleAppMinimumDistance(grilleapp)
      SetGrilleAppLightSpeedOffsets(grilleapp)

   End Sub

   Public Overridable Function GrilleAppQuestionSetting(ByVal SourceGA As AGrilleApp) As Boolean
      Dim dictionaryHasInfo As Boolean = False
      'Add any settings to be collected
      Return dictionaryHasInfo
   End Function
   ''' <summary>
   ''' Starts from the grille app's current thickness. Float and string questions supply
   ''' CurrentFloatValue, choice questions supply the chosen answer's FloatValue, and any other type
   ''' keeps the current value. Only a positive result is written, so an answer of 0 or -1 keeps the
   ''' existing thickness; a missing question or a Nothing grille app changes nothing.
   ''' </summary>
   Public Sub SetGrilleAppBarThickness(ByVal grilleApp As AGrilleApp)

      Dim Q As Question = Nothing
      If grilleApp IsNot Nothing Then
         Dim newVal As Single = 0.0F
         newVal = grilleApp.BarThickness

         Q = grilleApp.Questions("Grille App Bar Thickness")

         If Q IsNot Nothing Then
            Select Case Q.QuestionType
               Case QuestionTypes.FloatType, QuestionTypes.StringType
                  newVal = Q.CurrentFloatValue
               Case QuestionTypes.ChoiceType
                  If Q.CurrentAnswer IsNot Nothing Then newVal = Q.CurrentAnswer.FloatValue
            End Select

            If newVal > 0.0F Then grilleApp.BarThickness = newVal
         End If

      End If
   End Sub
   ''' <summary>
   ''' Uses the same lookup as the bar thickness setter, but zero is accepted: an answer of 0 sets
   ''' MinDistance to 0, while -0.5 is rejected and the old value stays.
   ''' </summary>
   Public Sub SetGrilleAppMinimumDistance(ByVal grilleApp As AGrilleApp)
      Dim Q As Question = Nothing
      If grilleApp IsNot Nothing Then
         Dim newVal As Single = 0.0F
         newVal = grilleApp.MinDistance

         Q = grilleApp.Questions("Grille App Min Distance")

         If Q IsNot Nothing Then
            Select Case Q.QuestionType
               Case QuestionTypes.FloatType, QuestionTypes.StringType
                  newVal = Q.CurrentFloatValue
               Case QuestionTypes.ChoiceType
                  If Q.CurrentAnswer IsNot Nothing Then newVal = Q.CurrentAnswer.FloatValue
            End Select

            If newVal >= 0.0F Then grilleApp.MinDistance = newVal
         End If

      End If
   End Sub
   ''' <summary>
   ''' The head and side offsets are read from two separate questions with the same type handling as
   ''' the other setters, but with no range check. Zero or negative answers are written as given,
   ''' and an offset whose question is missing is left untouched.
   ''' </summary>
   Public Sub SetGrilleAppLightSpeedOffsets(ByVal grilleApp As AGrilleApp)

      Dim Q As Question = Nothing
      If grilleApp IsNot Nothing Then
         Dim newVal As Single = 0.0F

         'Light SpeedOffsetHead
         newVal = grilleApp.LightSpeedOffsetHead
         Q = grilleApp.Questions("Grille App LightSpeed Height Offset")
         If Q IsNot Nothing Then
            Select Case Q.QuestionType
               Case QuestionTypes.FloatType, QuestionTypes.StringType
                  newVal = Q.CurrentFloatValue
               Case QuestionTypes.ChoiceType
                  If Q.CurrentAnswer IsNot Nothing Then newVal = Q.CurrentAnswer.FloatValue
            End Select
            grilleApp.LightSpeedOffsetHead = newVal
         End If
         'Light Speed OffsetSide
         newVal = grilleApp.LightSpeedOffsetSide
         Q = grilleApp.Questions("Grille App  LightSpeed Width Offset")
         If Q IsNot Nothing Then
            Select Case Q.QuestionType

               Case QuestionTypes.FloatType, QuestionTypes.StringType
                  newVal = Q.CurrentFloatValue
               Case QuestionTypes.ChoiceType
                  If Q.CurrentAnswer IsNot Nothing Then newVal = Q.CurrentAnswer.FloatValue
            End Select
            grilleApp.LightSpeedOffsetSide = newVal
         End If

      End If
   End Sub

   Public Overridable Sub AfterGrillePatternQuestionChangeLogic(ByVal NewQuestion As Question, ByVal OldQuestion As Question, ByVal SourceGP As AGrillePattern)
      'when windows may have been added or removed from the widthxheight plane they could need moved
      'get adv dwg
      IsWindowADPSynced(SourceGP.window, ADPSyncLevels.MeasSync)
   End Sub

   ''' <summary>
   ''' Every new question's comparison tolerance is set to 0.0001 first; drawings are then resynced
   ''' at measurement level.
   ''' </summary>
   Public Overridable Sub AfterGrilleAppChangedLogic(ByVal NewApp As AGrilleApp, ByVal OldApp As AGrilleApp, ByVal SourceWindow As AWindow)

      Dim Q As Question
      For Each Q In NewApp.Questions
         Q.CompareValueTolerance = 0.0001F
      Next

      If IsWindowADPSynced(SourceWindow, ADPSyncLevels.MeasSync) Then
         Dim adp As AAdvacnedDrawingParametric = TryCast(SourceWindow.ADP, AAdvacnedDrawingParametric)
         ' Or, rather than OrElse, makes both sync attempts run even when the first succeeds.
         ' Recalculation goes upward from the parent drawing only if either attempt returned True
         ' and the drawing is valid to recalculate.
         If adp.AttemptSyncFromAssignedOnOtherChanged("GrillesUpdated") Or _
            adp.AttemptSyncFromAssignedOnOtherChanged("TDLGrillesApplied") Then
            If adp.IsValidToRecalculate Then
               adp.Recalculate(adp.ParentADP, adp.ParentADP, RecalculationDirections.Up)
            End If
         ElseIf SourceWindow.SubUnitType = SubUnitTypes.NotSpecified Then
            'If we need to sync subunit windows -- do that here
            For Each subWin As AWindow In GetAllSubUnits(SourceWindow, SubUnitTypes.SubUnit)
               ' This pass is reached only when the main window's drawing did not sync and the
               ' window is not itself a sub-unit. Each sub-unit synced at measurement level gets
               ' the same two attempts and the same upward recalculation.
               If IsWindowADPSynced(subWin, ADPSyncLevels.MeasSync) Then
                  Dim subADP As AAdvacnedDrawingParametric = TryCast(subWin.ADP, AAdvacnedDrawingParametric)
                  If subADP.AttemptSyncFromAssignedOnOtherChanged("GrillesUpdated") Or _
                     subADP.AttemptSyncFromAssignedOnOtherChanged("TDLGrillesApplied") Then
                     If subADP.IsValidToRecalculate Then subADP.Recalculate(subADP.ParentADP, subADP.ParentADP, RecalculationDirections.Up)
                  End If
               End If
            Next
         End If
      End If

   End Sub
   ''' <summary>
   ''' Works like the grille app version, but makes only the GrillesUpdated attempt, with no TDL
   ''' attempt and no sub-unit pass.
   ''' </summary>
   Public Overridable Sub AfterGrillePatternChangedLogic(ByVal NewPattern As AGrillePattern, ByVal OldPattern As AGrillePattern, ByVal SourceWindow As AWindow)
      Dim Q As Question
      For Each Q In NewPattern.Questions
         Q.CompareValueTolerance = 0.0001F
      Next

      If IsWindowADPSynced(SourceWindow, ADPSyncLevels.MeasSync) Then
         Dim adp As AAdvacnedDrawingParametric = TryCast(SourceWindow.ADP, AAdvacnedDrawingParametric)
         If adp.AttemptSyncFromAssignedOnOtherChanged("GrillesUpdated") Then
            If adp.IsValidToRecalculate Then
               adp.Recalculate(adp.ParentADP, adp.ParentADP, RecalculationDirections.Up)
            End If
         End If
      End If
   End Sub
   ''' <summary>
   ''' Detects whether grille bars can change window sizes and, if they can, recalculates a drawing
   ''' and reapplies grilles. Two custom properties on the engine carry state between passes:
   ''' ApplyingFinalGrilles marks the final pass, and ReApplyingGrillesCount holds the nesting
   ''' depth. A missing property leaves the defaults of False and 0.
   ''' </summary>
   Public Overridable Sub AfterGrillesApplied(ByVal SourceEngine As AGrilleEngine)
      'TDL stuff
      Dim hasTDLBars As Boolean = False
      Dim reapplying As Integer = 0
      If SharedLibrary.GetCustomProperty(SourceEngine, "ApplyingFinalGrilles") IsNot Nothing Then
         hasTDLBars = CBool(GetCustomProperty(SourceEngine, "ApplyingFinalGrilles"))
      End If
      If SharedLibrary.GetCustomProperty(SourceEngine, "ReApplyingGrillesCount") IsNot Nothing Then
         reapplying = CInt(GetCustomProperty(SourceEngine, "ReApplyingGrillesCount"))
      End If

      ' Holds one flag per engine window, with indexes matching SourceEngine.Windows. The bound is
      ' Count - 1, so an engine with no windows gives an empty array and both loops do nothing.
      Dim mightResize(SourceEngine.Windows.Count - 1) As Boolean
      Dim w As Integer
      Dim appWin As AWindow
      Dim aGP As AGlassParametric
      Dim subWin As AWindow
      Dim cas As ACasementParametric
      For w = 0 To SourceEngine.Windows.Count - 1
         appWin = SourceEngine.Windows(w)
         ' A top-level window is flagged when any of its sub-unit glass drawings has syncing
         ' enabled and syncs from a GrilleBars change.
         If Not appWin.IsSubUnit Then
            For Each subWin In SharedLibrary.GetAllSubUnits(appWin, SubUnitTypes.SubUnit)
               aGP = TryCast(subWin.ADP, AGlassParametric)
               If aGP IsNot Nothing AndAlso aGP.SyncingEnabled AndAlso aGP.AttemptSyncFromAssignedOnOtherChanged("GrilleBars") Then
                  mightResize(w) = True
               End If
            Next
         End If
         ' The flag is then narrowed. It survives only if the window's drawing is a casement
         ' parametric that either syncs from assigned values or uses master-assigned equal sizing
         ' with frame-minus-opening sizing on height or width. A window whose drawing is not a
         ' casement parametric ends up unflagged.
         If mightResize(w) Then
            mightResize(w) = False
            cas = TryCast(appWin.ADP, ACasementParametric)
            If cas IsNot Nothing Then
               If cas.SyncingEnabled AndAlso cas.SyncFromAssigned Then
                  mightResize(w) = True  'Sets of GPs with mixed sequence could result in resize -- Always recalc sets with sync
               End If
               If Not mightResize(w) Then mightResize(w) = (cas.EqualSizingType = WindowADPEqualSizingTypes.MasterAssigned AndAlso (cas.GetMeasurementSizingMethod(ZALDETIACommonHelper.ExtendedMeasurementTypes.Height) = MeasurementSizingMethods.FrameMinusOpening OrElse cas.GetMeasurementSizingMethod(ZALDETIACommonHelper.ExtendedMeasurementTypes.Width) = MeasurementSizingMethods.FrameMinusOpening))

               'it should really be mullMinusOpening, but ADPSync doesn't handle that...
            End If
         End If
      Next
      Dim willResize As Boolean = False

      'otherwise, re-apply if there is TDL bars, and don't do subsequent iterations if the first re-application causes windows to resize.
      'this gets around the possibility of an infinite loop if for some reason the TDL bars need to go side to side.
      If Not hasTDLBars AndAlso reapplying <= 5 Then
         Dim i As Integer
         Dim adp As AAdvacnedDrawingParametric
         For i = 0 To SourceEngine.Windows.Count - 1
            If mightResize(i) Then
               adp = TryCast(SourceEngine.Windows(i).ADP, AAdvacnedDrawingParametric)
               If adp.IsValidToRecalculate Then
                  'check new dims
                  Dim oldHei(SourceEngine.Windows.Count - 1) As Single
                  Dim oldWid(SourceEngine.Windows.Count - 1) As Single
                  Dim j As Integer
                  For j = 0 To SourceEngine.Windows.Count - 1
                     oldWid(j) = SourceEngine.Windows(j).Width
                     oldHei(j) = SourceEngine.Windows(j).Height
                  Next
                  adp.Recalculate()
                  For j = 0 To SourceEngine.Windows.Count - 1
                     If Math.Abs(oldWid(j) - SourceEngine.Windows(j).Width) > 0.001 OrElse Math.Abs(oldHei(j) - SourceEngine.Windows(j).Height) > 0.001 Then
                        willResize = True
                     End If
                  Next
                  ' Each pass processes only the first flagged window whose drawing is valid to
                  ' recalculate.
                  Exit For
               End If
            End If
         Next
      End If

      If willResize Then
         ' The depth is raised only for the duration of ApplyGrilles, then restored, so any pass
         ' of this method run during that call reads reapplying + 1. When the engine has more than
         ' one windowset with a parent group, start Y positions are recalculated first.
         SharedLibrary.SetCustomProperty(SourceEngine, "ReApplyingGrillesCount", reapplying + 1)
         If SourceEngine.WindowSets.Count > 1 AndAlso SourceEngine.WindowSets(0).ParentWindowGroup IsNot Nothing Then
            SourceEngine.WindowSets(0).ParentWindowGroup.CalculateStartYs()
         End If
         SourceEngine.ApplyGrilles()
         SharedLibrary.SetCustomProperty(SourceEngine, "ReApplyingGrillesCount", reapplying)
         ' Only the outermost pass, at depth 0, runs one extra ApplyGrilles with
         ' ApplyingFinalGrilles set, so a pass of this method run during it skips recalculation.
         ' Trace: depth 0 resizes, the count is set to 1, grilles are reapplied, the count returns
         ' to 0, the final apply runs, and the flag is cleared.
         If reapplying <= 0 Then
            SharedLibrary.SetCustomProperty(SourceEngine, "ApplyingFinalGrilles", True)
            SourceEngine.ApplyGrilles()
            SharedLibrary.SetCustomProperty(SourceEngine, "ApplyingFinalGrilles", False)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Stamps each glass question of a window that has a grille pattern with a shared descriptor, a
   ''' locked state and product-based common logic.
   ''' </summary>
   Public Overridable Sub AfterGrillesAppliedToWindow(ByVal SourceEngine As AGrilleEngine, ByVal SourceWindow As AWindow)

      Dim Q As Question
      ' Pattern questions get the 0.0001 tolerance first, so the copy at the end of the glass loop
      ' passes that tolerance to glass questions with the same backend name.
      If SourceWindow.Grillepattern IsNot Nothing Then
         For Each Q In SourceWindow.Grillepattern.Questions
            Q.CompareValueTolerance = 0.0001F
         Next
      End If
      If SourceWindow.Grillepattern IsNot Nothing Then
         For Each g As Glass In SourceWindow.glass

            Dim loc As GlassLocations
            Dim measurementType As CombineGrillePatternQAType
            Dim AnswerString As String
            ' Start X, start Y, width and height joined with semicolons (a comma can be the decimal
            ' separator), e.g. 0, 0, 24, 36 gives "0;0;24;36". This keeps over-glass descriptors for
            ' panes at different places apart.
            Dim GPval As String = g.StartX & ";" & g.StartY & ";" & g.Width & ";" & g.Height

            AnswerString = String.Empty

            ' The descriptor kind is chosen per pane. Product kinds use the question name alone or
            ' prefix it with the pattern text and a comma; for example, UniqueProduct with a
            ' question named Tint gives the pattern text followed by ",Tint". The default kind
            ' uses the pane's location.
            measurementType = GetCombineGrilleQAType(SourceWindow, g)

            For Each Q In g.Questions
               Select Case measurementType
                  Case CombineGrillePatternQAType.Product
                     AnswerString = Q.BackendName
                  Case CombineGrillePatternQAType.ProductWithDisplayName
                     AnswerString = Q.DisplayName
                  Case CombineGrillePatternQAType.UniqueProduct
                     AnswerString = SourceWindow.Grillepattern.ToString & "," & Q.BackendName
                  Case CombineGrillePatternQAType.UniqueProductWithDisplayName
                     AnswerString = SourceWindow.Grillepattern.ToString & "," & Q.DisplayName

                  Case Else 'AnswerName 
                     ' For the default kind, the location name prefixes the question name.
                     ' Over-glass panes use the coordinate string instead, giving for example
                     ' "0;0;24;36 Tint".
                     loc = GetStandardGlassLocation(SourceWindow, g)
                     Dim sGloc As String = loc.ToString
                     Select Case loc
                        Case SharedLibrary.GlassLocations.OverGlass
                           sGloc = GPval
                     End Select
                     AnswerString = sGloc & " " & Q.BackendName
               End Select

               Q.CommonDescriptor = AnswerString
               Q.CommonLocked = CommonLock.Locked
               Q.CommonLogicValue = CommonLogicValues.ProductBased


               ' A glass question with no same-named pattern question keeps its own tolerance.
               Dim copyQ As Question = SourceWindow.Grillepattern.Questions(Q.BackendName)
               If copyQ IsNot Nothing Then Q.CompareValueTolerance = copyQ.CompareValueTolerance
            Next
         Next
      End If
   End Sub

End Class
