' Helper routines read and adjust questionnaire state on windows and windowsets: renaming series,
' showing or resetting questions and answers, classifying commodity, economy and price-book
' choices, and filtering steel-slab styles by panel width. Each helper walks the same model of
' window, question group, question and answers, looks entries up by backend-name keys, and treats
' Nothing as "not present". The Boolean checks only read state. The Set, Hide and Validate
' routines change visibility or current answers in place. CustomSlabAvailable is the one sizeable
' calculation: it turns jamb, moulding and glass-size answers into inch values, then uses the
' panel width to pick which slab-style answers stay visible.
Option Explicit On
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Constants"

#End Region

    ''' <summary>
    ''' Renames the windowset and sets each window's product-branding answer from a list of series
    ''' name-value pairs fetched through the shared library call. Each pair's Name is the text to
    ''' find and its Value is the replacement and answer key.
    ''' </summary>
    Private Sub SetWindowSetSeriesName(ByVal oWS As WeltaRia.Windowset)
        Dim nvlistSeries As List(Of WeltaRia.NameValue)

        ' The result may be Nothing, and the whole routine then does nothing.
        nvlistSeries = LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "GetSeriesNames", Nothing)

        If Not nvlistSeries Is Nothing Then
            For Each nvSeriesName As WeltaRia.NameValue In nvlistSeries
                ' Replacements run one pair after another on the updated name, so a later pair can
                ' also match text that an earlier pair inserted. For example, pair ("A","B") turns
                ' "A 100" into "B 100".
                If oWS.Name.Contains(nvSeriesName.Name) Then
                    oWS.Name = oWS.Name.Replace(nvSeriesName.Name, nvSeriesName.Value)

                End If

                ' The window loop sits inside the pair loop, so every window is checked against
                ' every pair. A window only changes when its SeriesName equals the pair's Name
                ' exactly.
                For Each ow As WeltaRia.Window In oWS.Windows
                    If ow.SeriesName = nvSeriesName.Name Then
                        Dim qg As QuestionGroup = ow.QuestionGroups.Item(qgUNITTYPE)
                        Dim q As Question = Nothing
                        If Not qg Is Nothing Then
                            q = qg.Questions.Item(qUNITTYPE__PRODUCT_BRANDING)
                        End If
                        If Not q Is Nothing Then
                            ' The branding answer changes only when an answer keyed by the pair's
                            ' Value exists. Otherwise the current answer is kept.
                            If Not q.Answers.Item(nvSeriesName.Value) Is Nothing Then
                                q.CurrentAnswer = q.Answers.Item(nvSeriesName.Value)
                            End If
                        End If
                    End If
                Next
            Next


        End If
    End Sub

    ''' <summary>
    ''' Makes the unit-type internal-options question visible for manufacturer users, then runs the
    ''' shared question validation on it.
    ''' </summary>
    Private Sub ValidateShowAdditionalOptionsQuestion(ByVal SourceWindow As WeltaRia.Window)
        Dim q As Question = Nothing
        Dim qg As QuestionGroup = SourceWindow.QuestionGroups(qgUNITTYPE)

        'Added as part of JIRA IP-549
        If Not qg Is Nothing Then
            q = qg.Questions(qUNITINTERNALOPTIONS)
        End If

        If Not q Is Nothing Then
            ' Visibility is only ever raised here and never cleared. A question that is already
            ' visible stays visible for non-manufacturer users too.
            Dim VisibleStatus As Boolean = False
            If Not SourceWindow.UserObject Is Nothing Then
                If SourceWindow.UserObject.Manufacturer = True Then
                    VisibleStatus = True
                End If
            End If
            If VisibleStatus = True Then
                q.Visible = True
            End If

            ' Validation runs whenever the question exists, whatever the user type. The window is
            ' cast to AWindow for the shared helper.
            SharedLibrary.QnAHelpers.ValidateQuestion(CType(SourceWindow, AWindow), q)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when three things hold: IsInternalOptionsEnabled passes, the window's user
    ''' is a manufacturer, and the upper-cased user name is one of four fixed names.
    ''' </summary>
    Private Function isInternalSuperUser(ByVal ow As WeltaRia.Window) As Boolean
        Dim username As String = ""
        Dim acceptUser As Boolean = False

        If IsInternalOptionsEnabled(ow) Then
            If Not ow.UserObject Is Nothing Then
                If ow.UserObject.Manufacturer = True Then
                    ' Upper-casing makes the name match case-insensitive, so a lower-case login
                    ' still matches the upper-case literals below.
                    username = ow.UserObject.UserName.ToUpper
                    If username = "ALEXR" OrElse username = "SAMT" Then
                        acceptUser = True
                    ElseIf username = "JORDANP" OrElse username = "CASEYM" Then
                        acceptUser = True
                    End If


                End If
            End If
        End If

        Return acceptUser
    End Function


    ''' <summary>
    ''' Checks, windowset by windowset, that every window with a visible and answered commodity
    ''' question has the same commodity backend name.
    ''' </summary>
    Private Function ValidateCommodityOptions(ByVal oCommon As WeltaRia.VSACommon) As Boolean
        Dim qCommodityValue As String
        Dim bCommodityOptionSelected As Boolean = False
        ' The result starts True, so a Nothing oCommon or a set with no answered commodity
        ' questions counts as matching.
        Dim bAllMatch As Boolean = True

        If Not oCommon Is Nothing Then
            For Each ows As Windowset In oCommon.WindowSets
                ' The reference value resets for each windowset, so windows are compared only with
                ' others in the same windowset.
                qCommodityValue = ""
                For Each ow As Window In ows.Windows
                    If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY) Is Nothing Then
                        ' Only visible questions with a current answer and a non-empty backend
                        ' name take part. Hidden or blank answers are skipped.
                        If ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).Visible = True AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer Is Nothing AndAlso ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName <> "" Then
                            bCommodityOptionSelected = True
                            ' The first qualifying window becomes the reference. A reference of
                            ' "UNANSWERED" (any case) is replaced by the next answer instead of
                            ' being compared. For example, "Economy" followed by "Promo Plus" in
                            ' one windowset sets the result to False.
                            If Not qCommodityValue = "" And Not qCommodityValue.ToUpper = "UNANSWERED" Then
                                If Not ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName = qCommodityValue Then
                                    ' Once a mismatch is found, the result stays False. The loops
                                    ' still run to the end.
                                    bAllMatch = False

                                End If
                            Else
                                qCommodityValue = ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName
                            End If

                        End If
                    End If
                Next
            Next

        End If

        ValidateCommodityOptions = bAllMatch


    End Function


    ''' <summary>
    ''' Returns True when the visible, answered commodity question's backend name is the value held
    ''' in qCOMMODITY or one of three fixed program names. Any other answer, including "Economy",
    ''' gives False.
    ''' </summary>
    Private Function isCommodityDoor(ByVal ow As WeltaRia.Window) As Boolean
        Dim result As Boolean = False


        If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY) Is Nothing Then
            If ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).Visible = True AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer Is Nothing Then
                'IP-806
                If ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName = qCOMMODITY Then
                    result = True

                ElseIf ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName = "Promo Plus" Then
                    result = True
                ElseIf ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName = "Commodity Stock Program ON" Then
                    result = True
                ElseIf ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName = "Commodity Stock Program QC" Then
                    result = True
                End If
            End If

        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns True only when the commodity question is visible and its answer's backend name is
    ''' exactly "Economy". This is case-sensitive.
    ''' </summary>
    Private Function isEconomyDoor(ByVal ow As WeltaRia.Window) As Boolean
        Dim result As Boolean = False

        If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY) Is Nothing Then
            If ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).Visible = True AndAlso Not ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer Is Nothing Then
                If ow.QuestionGroups(qgUNITTYPE).Questions(qCOMMODITY).CurrentAnswer.BackendName = "Economy" Then
                    result = True
                End If
            End If

        End If

        Return result

    End Function


    ''' <summary>
    ''' Reports the 2016 slider price book as selected when either of two independent checks passes:
    ''' the client price-book settings answer, or the "Price List Override" answer.
    ''' </summary>
    Private Function IsSliderUSD2016PricebookSelected(ByVal ow As WeltaRia.Window) As Boolean
        Dim blnSliderUSD2016Pricebook As Boolean = False

        ' The settings check runs only when clientInfo is set. Any exception there, such as a
        ' missing question, is swallowed and leaves that check False.
        If Not clientInfo Is Nothing Then
            Try
                If Not ow Is Nothing Then

                    ' This check is a case-insensitive substring test, so any settings value
                    ' containing "SLIDERUSD2016" qualifies.
                    If CSSharedFunctions.GetQuestion(ow, qgUNITTYPE, qUNITTYPE_CLIENT_PRICEBOOK_SETTINGS).CurrentStringValue.ToUpper.Contains("SLIDERUSD2016") Then
                        blnSliderUSD2016Pricebook = True
                    End If

                End If
            Catch ex As Exception

            End Try
        End If

        ' The override check runs even when clientInfo is Nothing. Its exceptions are also
        ' ignored, so a missing answer simply leaves the flag unchanged.
        Try
            Dim sCurrentAnswerBackendName As String

            sCurrentAnswerBackendName = ""

            sCurrentAnswerBackendName = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, "Price List Override")
            Dim value As String = sCurrentAnswerBackendName.ToUpper()

            ' Both sides are upper-cased, so "slider usd 2016" and "Slider USD 2016" both match.
            ' Unlike the settings check, this is a whole-value comparison.
            If value = "Slider USD 2016".ToUpper() Then
                blnSliderUSD2016Pricebook = True
            End If


        Catch ex2 As Exception

        End Try

        Return blnSliderUSD2016Pricebook

    End Function


    Private Function isTransomSpecialOrder(ByVal ow As WeltaRia.Window) As Boolean

        ' The result starts True and nothing below changes it, so the function returns True
        ' whenever it completes.
        Dim bResult As Boolean = True
        Dim ParentCommon As VSACommon
        Dim ParentCommonList As CommonList
        Dim wsParent As Windowset

        wsParent = Nothing
        ParentCommonList = Nothing
        ParentCommon = Nothing


        ' The parent windowset is taken only when present. The parent common list is read only
        ' when both the windowset and its ParentCommon exist.
        If Not ow.ParentWindowset Is Nothing Then
            wsParent = CType(ow.ParentWindowset, Windowset)
        End If


        If Not wsParent Is Nothing AndAlso Not wsParent.ParentCommon Is Nothing Then

            ParentCommonList = wsParent.ParentCommon
            For Each oC As VSACommon In ParentCommonList
            Next
        End If


        Return bResult
    End Function

    ''' <summary>
    ''' This function hides all answers to the question in this window
    ''' </summary>
    ''' <param name="oW"></param>
    ''' <param name="questiongroup"></param>
    ''' <param name="questionname"></param>
    ''' <remarks></remarks>
    Private Sub HideAllAnswersByQuestion(ByVal oW As WeltaRia.Window, ByVal questiongroup As String, ByVal questionname As String)
        ' Each level of group, question and answer collection is checked for Nothing, so a missing
        ' key leaves the window unchanged rather than failing.
        If Not oW Is Nothing Then
            If Not oW.QuestionGroups.Item(questiongroup) Is Nothing Then
                If Not oW.QuestionGroups.Item(questiongroup).Questions.Item(questionname) Is Nothing Then
                    If Not oW.QuestionGroups.Item(questiongroup).Questions.Item(questionname).Answers Is Nothing Then
                        ' Answers are walked by index from 0 to Count - 1. Only answers that are
                        ' currently visible are set hidden; the rest are not touched.
                        For I As Integer = 0 To oW.QuestionGroups.Item(questiongroup).Questions.Item(questionname).Answers.Count - 1
                            If oW.QuestionGroups.Item(questiongroup).Questions.Item(questionname).Answers.Item(I).Visible = True Then
                                oW.QuestionGroups.Item(questiongroup).Questions.Item(questionname).Answers.Item(I).Visible = False
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' This function hides all answers
    ''' </summary>
    ''' <param name="oW"></param>
    ''' <remarks></remarks>
    Private Sub HideAllAnswers(ByVal oW As WeltaRia.Window, ByVal strQuestion As String)
        ' Finds questions whose backend name, with spaces removed, equals strQuestion exactly
        ' (case-sensitive). It hides all their answers, then shows "Unanswered" again if it
        ' exists. For example, "Door Style" matches "DoorStyle".
        If Not oW Is Nothing AndAlso Len(strQuestion) > 0 Then

            For Each oQG As WeltaRia.QuestionGroup In oW.QuestionGroups
                For Each sQ As Question In oQG.Questions

                    ' The comparison removes spaces from the backend name only. A strQuestion that
                    ' contains spaces can never match.
                    If sQ.BackendName.Replace(" ", "") = strQuestion Then
                        sQ.HideAllAnswers()
                        If Not sQ.Answers.Item("Unanswered") Is Nothing Then
                            sQ.Answers.Item("Unanswered").Visible = True
                        Else
                            ' Exit For leaves only the inner question loop of the current group.
                            ' Later groups are still searched, so a matching question in another
                            ' group is handled too.
                            Exit For
                        End If
                        Exit For
                    End If

                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' This function will set the answer to the group question to unanswered if the group question is not visible. This is used when all questions in a group should change visibility
    ''' </summary>
    ''' <param name="oW"></param>
    ''' <remarks></remarks>
    Private Sub SetUnansweredForNonVisible(ByVal oW As WeltaRia.Window, ByVal strQuestion As String)
        ' Resets a matching question to its "Unanswered" answer only when that question is hidden.
        ' The question is matched by backend name with "/" and spaces removed, so "Grille /
        ' Pattern" matches "GrillePattern".
        If Not oW Is Nothing AndAlso Len(strQuestion) > 0 Then

            For Each oQG As WeltaRia.QuestionGroup In oW.QuestionGroups
                For Each sQ As Question In oQG.Questions
                    Dim sValue As String
                    sValue = sQ.BackendName.Replace("/", "")
                    If sValue.Replace(" ", "") = strQuestion Then
                        ' A visible match is left as it is. The search then moves on to the next
                        ' group, because Exit For ends only the inner loop.
                        If sQ.Visible Then Exit For
                        sQ.CurrentAnswer = sQ.Answers.Item("Unanswered")
                        Exit For
                    End If

                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' This function will set the answer to the group question to unanswered if the group question is visible. This is used when all questions in a group should change visibility
    ''' </summary>
    ''' <param name="oW"></param>
    ''' <remarks></remarks>
    Private Sub SetUnansweredForVisible(ByVal oW As WeltaRia.Window, ByVal strQuestion As String)
        ' This is the mirror of SetUnansweredForNonVisible: a matching question is reset to
        ' "Unanswered" only when it is visible, and hidden matches are left alone.
        If Not oW Is Nothing AndAlso Len(strQuestion) > 0 Then

            For Each oQG As WeltaRia.QuestionGroup In oW.QuestionGroups
                For Each sQ As Question In oQG.Questions
                    Dim sValue As String
                    sValue = sQ.BackendName.Replace("/", "")
                    If sValue.Replace(" ", "") = strQuestion Then
                        If sQ.Visible = False Then Exit For
                        sQ.CurrentAnswer = sQ.Answers.Item("Unanswered")
                        Exit For
                    End If

                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' This function sets each question of the group that is not visible to unanswered or none
    ''' </summary>
    ''' <param name="oW"></param>
    ''' <param name="strGroup"></param>
    ''' <remarks></remarks>
    Private Sub GroupSetUnansweredForNonVisible(ByVal oW As WeltaRia.Window, ByVal strGroup As String)
        ' Resets every hidden question in each group whose backend name, upper-cased with spaces
        ' and "/" removed, equals strGroup upper-cased. The match ignores case, but strGroup
        ' itself must not contain spaces or slashes.
        If Not oW Is Nothing AndAlso Len(strGroup) > 0 Then
            ' Every group is tested, so several groups that normalise to the same name are all
            ' processed.
            For Each oQG As WeltaRia.QuestionGroup In oW.QuestionGroups
                If Not oQG Is Nothing Then
                    If oQG.BackendName.ToUpper.Replace(" ", "").Replace("/", "") = strGroup.ToUpper Then

                        Dim oQGG As QuestionGroup = oQG
                        If Not oQGG Is Nothing Then
                            For Each oQQ As Question In oQGG.Questions
                                If oQQ.Visible = False Then
                                    ' "Unanswered" is preferred and "None" is the fallback. A
                                    ' question with neither answer keeps its current answer.
                                    If Not oQQ.Answers.Item("Unanswered") Is Nothing Then
                                        oQQ.CurrentAnswer = oQQ.Answers.Item("Unanswered")
                                    ElseIf Not oQQ.Answers.Item("None") Is Nothing Then
                                        oQQ.CurrentAnswer = oQQ.Answers.Item("None")
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' This function sets each visible question of the group to unanswered or none
    ''' </summary>
    ''' <param name="oW"></param>
    ''' <param name="strGroup"></param>
    ''' <remarks></remarks>
    Private Sub GroupSetUnansweredForVisible(ByVal oW As WeltaRia.Window, ByVal strGroup As String)
        ' This is the mirror of GroupSetUnansweredForNonVisible: in matching groups, only visible
        ' questions are reset, to "Unanswered" or else "None".
        If Not oW Is Nothing AndAlso Len(strGroup) > 0 Then
            For Each oQG As WeltaRia.QuestionGroup In oW.QuestionGroups
                If Not oQG Is Nothing Then
                    If oQG.BackendName.ToUpper.Replace(" ", "").Replace("/", "") = strGroup.ToUpper Then

                        Dim oQGG As QuestionGroup = oQG
                        If Not oQGG Is Nothing Then
                            For Each oQQ As Question In oQGG.Questions
                                If oQQ.Visible = True Then
                                    If Not oQQ.Answers.Item("Unanswered") Is Nothing Then
                                        oQQ.CurrentAnswer = oQQ.Answers.Item("Unanswered")
                                    ElseIf Not oQQ.Answers.Item("None") Is Nothing Then
                                        oQQ.CurrentAnswer = oQQ.Answers.Item("None")
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
    End Sub

#Region "Slab Calls"
    ''' <summary>
    ''' IP-23 QRF 17
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsSlabCallWidth(ByVal oWindow As Window, ByVal strCallwidth As String) As Boolean
        ' Compares the first two characters of the Call Width answer's backend name with
        ' strCallwidth. For example, "30..." matches "30". Construction lumber sets and a Nothing
        ' window give False.
        Dim CustomString As String = ""
        Dim Parse As String = ""
        ' False is set through the function name, and that value is returned whenever the Return
        ' True branch is not reached.
        IsSlabCallWidth = False
        If Not oWindow Is Nothing Then
            If Not oWindow.ProductType = ProductTypes.ConstrLumberSet Then
                ' The Call Width dimension and its current answer are used without a Nothing
                ' check, so a window without them raises an exception.
                CustomString = oWindow.Dimensions("Call Width").CurrentAnswer.BackendName

                ' When the answer contains "Custom", Parse stays empty. Left then gives "", so
                ' only an empty strCallwidth can match.
                If Not CustomString.Contains("Custom") Then
                    Parse = CustomString
                End If

                ' Left returns the whole string when it is shorter than two characters, so a
                ' one-character answer is compared whole.
                Parse = Left(Parse, 2)
                If strCallwidth = Parse Then
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' This works the same way as IsSlabCallWidth but reads the "Call Height" dimension. The
    ''' parameter keeps the name strCallwidth but holds the height prefix to match.
    ''' </summary>
    Public Function IsSlabCallHeight(ByVal oWindow As Window, ByVal strCallwidth As String) As Boolean
        Dim CustomString As String = ""
        Dim Parse As String = ""
        IsSlabCallHeight = False

        If Not oWindow Is Nothing Then
            If Not oWindow.ProductType = ProductTypes.ConstrLumberSet Then
                CustomString = oWindow.Dimensions("Call Height").CurrentAnswer.BackendName

                If Not CustomString.Contains("Custom") Then
                    Parse = CustomString
                End If

                Parse = Left(Parse, 2)
                If strCallwidth = Parse Then
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' For wood patio sliding doors, works out inch values from the frame answers and then shows or
    ''' hides steel-slab style answers by the panel width dimension. Other product types and a
    ''' Nothing window are left unchanged.
    ''' </summary>
    Public Sub CustomSlabAvailable(ByVal oWindow As Window)

        If Not oWindow Is Nothing Then
            If oWindow.ProductType = ProductTypes.WoodPatioSlidingDoor Then


                Dim lNearstWidthPanel As Single = 17.75
                Dim lNearstWidthPanelDoor As Single = 14.0F
                Dim lNearWidth As Single = 35.75
                ' These two bounds split the panel width into ranges: below 18.75, between 18.75
                ' and 25, and above 25.
                Dim lemptywidth As Single = 18.75
                Const mullioncalculatedwidth As Double = 0.25
                Dim lMaxWidth As Single = 25.0F

                Dim lcalculatedPvcmultiGauge As Single = 0.0F
                Dim lcalulativeWidthwithout As Single = 0.0F
                ' The glass width plus 2 replaces this value of 9 only when a glass size is
                ' answered.
                Dim lcalulativeWidthwithson As Single = 9.0F
                Dim lsideliteGauge As Single = 0.0F
                Dim lShowstreemaxwidth As Boolean = False
                Dim lFrameWidth As Double = oWindow.Dimensions.Item(qDIMENSION__FRAME_WIDTH).Value
                Dim Jamb As Single = 0.0F

                Dim qgFrameGroup As QuestionGroup = oWindow.QuestionGroups.Item(qgFRAME)

                Dim qMulKit As Question
                Dim qSteelSlabStyle As Question

                Dim qPvcDoorMoudligde As Question

                Dim qJambThickness As Question

                Dim qgUnitTypeGroup As QuestionGroup = oWindow.QuestionGroups.Item(qgUNITTYPE)
                ' The groups and questions below are used without Nothing checks, so each must
                ' exist on a wood patio sliding door window.
                qMulKit = qgUnitTypeGroup.Questions.Item(qUNITTYPE__MULLING_CONSTRUCTION_METHOD)

                Dim qgSidelitePanelGroup As QuestionGroup = oWindow.QuestionGroups.Item(qgSIDELITEPANEL)
                Dim qGlassSize As Question = qgSidelitePanelGroup.Questions.Item(qSIDELITEGLASSSIZE)
                qPvcDoorMoudligde = qgFrameGroup.Questions.Item(qFRAME__PVC_MULTIPURPOSE_MOULDING)
                qJambThickness = qgFrameGroup.Questions.Item(qFRAME__JAMB_THICKNESS)

                qSteelSlabStyle = qgSidelitePanelGroup.Questions.Item(qSIDELITESTEELSLAB)
                Dim sCurrentAnswerBackendName As String = ""

                ' Maps the jamb thickness answer to a working inch value. For example, "1 1/2""
                ' gives 1.4375. Any other answer leaves Jamb at 0.
                If qJambThickness.CurrentAnswerBackendName = "1 1/4""" Then
                    Jamb = 1.1875
                ElseIf qJambThickness.CurrentAnswerBackendName = "1 1/2""" Then
                    Jamb = 1.4375
                ElseIf qJambThickness.CurrentAnswerBackendName = "1 5/8""" Then
                    Jamb = 1.625
                End If


                ' Maps the multipurpose moulding answer to an added gauge in inches. The third
                ' case compares against the value held in the question-name constant. Unknown
                ' answers leave the gauge at 0.
                If qPvcDoorMoudligde.CurrentAnswerBackendName = "No Door Stopper" Then
                    lcalculatedPvcmultiGauge = 0.0F
                ElseIf qPvcDoorMoudligde.CurrentAnswerBackendName = "No Multipurpose Moulding" Then
                    lcalculatedPvcmultiGauge = 0.047
                ElseIf qPvcDoorMoudligde.CurrentAnswerBackendName = qFRAME__PVC_MULTIPURPOSE_MOULDING Then
                    lcalculatedPvcmultiGauge = (0.105 + 0.227)
                ElseIf qPvcDoorMoudligde.CurrentAnswerBackendName = "Two Steps PVC Installation moulding with WS guard" Then
                    lcalculatedPvcmultiGauge = 0.5625F
                End If

                sCurrentAnswerBackendName = ""

                If Not qGlassSize.CurrentAnswer Is Nothing Then
                    ' The glass size text comes from the answer's ToString rather than its backend
                    ' name, and it is expected in the form "W x H".
                    sCurrentAnswerBackendName = qGlassSize.CurrentAnswer.ToString()
                End If
                Dim WidthPart2 As String()
                Dim HeightPanel2 As String
                Dim fractionPart2 As String
                Dim pieces2 As String()
                Dim pieces27 As String()
                Dim AnswerValue As Double

                ' Only the width part before " x " is parsed, as a whole number or as a whole
                ' number plus a fraction. For example, "22 1/2 x 64" splits into "22" and "1/2",
                ' giving 22 + 1/2 = 22.5.
                If sCurrentAnswerBackendName.Contains(" x ") Then
                    pieces2 = Split(sCurrentAnswerBackendName, " x ")
                    pieces27 = Split(pieces2(0).Trim, " ")

                    ' A single token such as "24" is read directly with Val.
                    If UBound(pieces27) = 0 Then
                        AnswerValue = Val(pieces27(0))
                    End If

                    If UBound(pieces27) > 0 Then
                        ' The second token is split on "/", so it must have the form "n/d". A
                        ' token with no slash raises an index exception at WidthPart2(1).
                        WidthPart2 = Split(pieces27(1).Trim, "/")

                        fractionPart2 = WidthPart2(0)
                        HeightPanel2 = WidthPart2(1)

                        AnswerValue = Val(pieces27(0)) + Val(fractionPart2) / Val(HeightPanel2)
                    End If
                End If
                ' An answered glass size sets the running width to the glass width plus 2. For
                ' example, 22.5 becomes 24.5.
                If qGlassSize.CurrentAnswerBackendName <> "Unanswered" Then
                    lcalulativeWidthwithson = AnswerValue + 2

                End If


                ' Continuous-structural mulling counts one jamb and its moulding plus fixed 1 and
                ' 0.375 allowances. For example, a 1.4375 jamb, 0.047 gauge and 24.5 glass width
                ' give 1.4375 + 0.047 + 24.5 + 0.25 + 1 + 0.375, about 27.61.
                If qMulKit.CurrentAnswerBackendName = "Continuous-Structural" Then

                    lcalulativeWidthwithout = (Jamb + lcalculatedPvcmultiGauge + lcalulativeWidthwithson + mullioncalculatedwidth + 1 + 0.375)
                    lsideliteGauge = oWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value

                    lShowstreemaxwidth = oWindow.Dimensions("Sidelite Call Width").Value < 0

                Else
                    ' Other mulling methods count the jamb and moulding on both sides instead.
                    ' With the same inputs this is 1.4375 + 0.047 + 24.5 + 0.25 + 1.4375 + 0.047,
                    ' about 27.72.
                    lcalulativeWidthwithout = (Jamb + lcalculatedPvcmultiGauge + lcalulativeWidthwithson +
                                                   mullioncalculatedwidth + Jamb + lcalculatedPvcmultiGauge)
                    lsideliteGauge = oWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value

                    lShowstreemaxwidth = oWindow.Dimensions("Sidelite Call Width").Value < 0
                End If

                ' Every range test uses only the panel width, so each answer in a pass falls into
                ' the same range.
                For Each qSlabAnsh As Answer In qSteelSlabStyle.Answers
                    ' Between 18.75 and 25 (exclusive), only Unanswered, Flush, Executive Panel
                    ' and Dynastie Moulding Pattern stay visible, and every other answer is
                    ' hidden. For example, a 20-inch panel lands here.
                    If lsideliteGauge > lemptywidth AndAlso lsideliteGauge < lMaxWidth Then

                        If qSlabAnsh.BackendName = "Unanswered" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "Flush" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())
                        ElseIf qSlabAnsh.BackendName = "Executive Panel" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())
                        ElseIf qSlabAnsh.BackendName = "Dynastie Moulding Pattern" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())
                        Else
                            qSteelSlabStyle.Answers.SetVisible(False, qSlabAnsh.ToString())
                        End If

                    End If

                    ' Below 18.75, a longer list of narrow and 95-inch styles is shown and the
                    ' rest are hidden. A width of exactly 18.75 or exactly 25 matches no block, so
                    ' visibility stays as it was.
                    If lsideliteGauge < lemptywidth Then

                        If qSlabAnsh.BackendName = "Unanswered" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "Flush" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "Flush Sidelite 95in" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "1-Panel 36" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "1-Panel 48" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "1-Panel 36 XE" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "1-Panel 48 XE" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())


                        ElseIf qSlabAnsh.BackendName = "Craftsman Sidelite" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "95in 3-Panel" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "95 in 1-Panel 48" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "3-Panel" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "Executive Panel" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "Dynastie Moulding Pattern" Then
                            qSteelSlabStyle.Answers.SetVisible(True, qSlabAnsh.ToString())

                        Else
                            qSteelSlabStyle.Answers.SetVisible(False, qSlabAnsh.ToString())
                        End If

                    End If


                    ' Above 25, only the four listed panel styles are hidden. Every other answer
                    ' keeps whatever visibility it already had.
                    If lsideliteGauge > lemptywidth AndAlso lsideliteGauge > lMaxWidth Then

                        If qSlabAnsh.BackendName = "1-Panel 36" Then
                            qSteelSlabStyle.Answers.SetVisible(False, qSlabAnsh.ToString())
                        ElseIf qSlabAnsh.BackendName = "1-Panel 48" Then
                            qSteelSlabStyle.Answers.SetVisible(False, qSlabAnsh.ToString())

                        ElseIf qSlabAnsh.BackendName = "95 in 1-Panel 48" Then
                            qSteelSlabStyle.Answers.SetVisible(False, qSlabAnsh.ToString())


                        ElseIf qSlabAnsh.BackendName = "3-Panel" Then
                            qSteelSlabStyle.Answers.SetVisible(False, qSlabAnsh.ToString())

                        End If


                    End If


                Next
            End If

        End If
    End Sub
#End Region

End Class
