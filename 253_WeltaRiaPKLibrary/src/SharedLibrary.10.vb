Option Strict Off
Option Explicit On 

Imports WeltaRia
Imports System
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports System.Collections.Generic
Imports WeltaRia.ClassLibrary
Imports System.Drawing
Imports System.Math

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class QnAHelpers

#Region " Question Filtering "

        ''' <summary>
        ''' Applies the project's standard filtering to a question for the current window.
        ''' </summary>
        ''' <param name="SourceQuestion">Question to be filtered.</param>
        <Obsolete("Use ApplyStandardFiltering(ByVal SourceQuestion As Question, ByVal sourceWindow As AWindow)")> _
        Public Shared Sub ApplyStandardFiltering(ByVal SourceQuestion As Question)
            ' Questions go through the shared routine with the flag False. The dimension overloads
            ' pass True.
            ApplyStandardFilteringShared(SourceQuestion, False, Nothing)
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to a question.
        ''' </summary>
        ''' <param name="SourceQuestion">Question to be filtered.</param>
        ''' <param name="sourceWindow">Window to which filtering is applied.</param>
        Public Shared Sub ApplyStandardFiltering(ByVal SourceQuestion As Question, ByVal sourceWindow As AWindow)
            ApplyStandardFilteringShared(SourceQuestion, False, sourceWindow)
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the designated set of questions for the current window.
        ''' </summary>
        ''' <param name="SourceQuestions">Questions to be filtered.</param>
        <Obsolete("Use ApplyStandardFilteringToAllQuestions(SourceQuestions As QuestionList, ByVal sourceWindow As AWindow)")> _
        Public Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceQuestions As QuestionList)
            For Each sourceQuestion As Question In SourceQuestions
                ApplyStandardFilteringShared(sourceQuestion, False, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the designated set of questions for the specified window.
        ''' </summary>
        ''' <param name="SourceQuestions">Questions to be filtered.</param>
        ''' <param name="sourceWindow">Window to which filtering is applied.</param>
        Public Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceQuestions As QuestionList, ByVal sourceWindow As AWindow)
            For Each sourceQuestion As Question In SourceQuestions
                ApplyStandardFiltering(sourceQuestion, sourceWindow)
            Next
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the questions of the designated question groups.
        ''' </summary>
        ''' <param name="SourceQuestionGroups">Question groups whose questions are to be filtered.</param>
        <Obsolete("Use ApplyStandardFilteringToAllQuestions(SourceQuestionGroups As QuestionGroupList, library As MIREVELLibrary)")> _
        Public Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceQuestionGroups As QuestionGroupList)
            For Each sourceQuestionGroup As QuestionGroup In SourceQuestionGroups
                ' The cast types Nothing as AWindow so that the QuestionList and AWindow overload
                ' is called. Each group's questions are filtered with no window.
                ApplyStandardFilteringToAllQuestions(sourceQuestionGroup.Questions, CType(Nothing, AWindow))
            Next
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the questions of the designated question groups
        ''' for the specified window.
        ''' </summary>
        ''' <param name="SourceQuestionGroups">Question groups whose questions are to be filtered.</param>
        ''' <param name="sourceWindow">Window to which filtering is applied.</param>
        Public Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceQuestionGroups As QuestionGroupList, ByVal sourceWindow As AWindow)
            For Each sourceQuestionGroup As QuestionGroup In SourceQuestionGroups
                ApplyStandardFilteringToAllQuestions(sourceQuestionGroup.Questions, sourceWindow)
            Next
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the questions in the current window.
        ''' Procedure does not recurse into subunits.
        ''' </summary>
        ''' <param name="SourceWindow">Window to which filtering is applied.</param>
        Public Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceWindow As AWindow)
            'use overload to filter all of the projects standard questions
            ApplyStandardFilteringToAllQuestions(SourceWindow.QuestionGroups, SourceWindow)
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the questions in the current window.
        ''' </summary>
        ''' <param name="SourceWindow">Window to which filtering is applied.</param>
        ''' <param name="CheckSubUnits">True to filter the sub-units, false otherwise.</param>
        Public Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceWindow As AWindow, ByVal CheckSubUnits As Boolean)
            'use overload to filter all of the projects standard questions
            ApplyStandardFilteringToAllQuestions(SourceWindow.QuestionGroups, SourceWindow)

            'check subunits
            If CheckSubUnits Then
                ' The recursion is depth-first, parent before children. Passing CheckSubUnits on
                ' means every nested level is filtered, not just the direct sub-units.
                For Each sourceSubWindow As AWindow In SourceWindow.SubUnits
                    ApplyStandardFilteringToAllQuestions(sourceSubWindow, CheckSubUnits)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the questions of a grille application.
        ''' </summary>
        ''' <param name="SourceGrilleApp">Grille application whose questions are to be filtered.</param>
        Public Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceGrilleApp As AGrilleApp)
            ' The grille application's questions are filtered against its own window.
            ApplyStandardFilteringToAllQuestions(SourceGrilleApp.Questions, SourceGrilleApp.window)
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the questions of a wrapping.
        ''' </summary>
        ''' <param name="SourceWrapping">Wrapping whose questions are to be filtered.</param>
        Public Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceWrapping As MIREVELWrapping)
            ' An empty or Nothing wrapping is skipped. Otherwise the wrapping's question groups
            ' are filtered against its first window only.
            If SourceWrapping IsNot Nothing AndAlso SourceWrapping.Windows.Count > 0 Then
                ApplyStandardFilteringToAllQuestions(SourceWrapping.QuestionGroups, SourceWrapping.Windows(0))
            End If
        End Sub

#End Region

#Region " Dimension Filtering "

        ''' <summary>
        ''' Applies the project's standard filtering to a dimension for the current window.
        ''' </summary>
        ''' <param name="SourceDimension">Dimension to be filtered.</param>
        ''' <remarks>
        ''' The project's standard filter is typically expressed as the visibility and/or locked
        ''' status of that dimension in the current window, determined by the designer.
        ''' </remarks>
        <Obsolete("Use ApplyStandardFiltering(ByVal SourceDimension As Dimension, ByVal sourceWindow As AWindow)")> _
        Public Shared Sub ApplyStandardFiltering(ByVal SourceDimension As Dimension)
            ' Dimensions pass True to the shared routine. The obsolete overloads also pass a
            ' Nothing window.
            ApplyStandardFilteringShared(SourceDimension, True, Nothing)
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to a dimension.
        ''' </summary>
        ''' <param name="SourceDimension">Dimension to be filtered.</param>
        ''' <param name="sourceWindow">Window to which filtering is applied.</param>
        ''' <remarks>
        ''' The project's standard filter is typically expressed as the visibility and/or locked
        ''' status of that dimension in the current window, determined by the designer.
        ''' </remarks>
        Public Shared Sub ApplyStandardFiltering(ByVal SourceDimension As Dimension, ByVal sourceWindow As AWindow)
            ApplyStandardFilteringShared(SourceDimension, True, sourceWindow)
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the designated set of dimensions for the current window.
        ''' </summary>
        ''' <param name="SourceDimensions">Dimensions to be filtered.</param>
        ''' <remarks>
        ''' The project's standard filter is typically expressed as the visibility and/or locked
        ''' status of a dimension in the current window, determined by the designer.
        ''' </remarks>
        <Obsolete("Use ApplyStandardFilteringToAllDimensions(SourceDimensions As DimensionList, library As MIREVELLibrary)")> _
        Public Shared Sub ApplyStandardFilteringToAllDimensions(ByVal SourceDimensions As DimensionList)
            For Each sourceDimension As Dimension In SourceDimensions
                ApplyStandardFilteringShared(sourceDimension, True, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the designated set of dimensions for the specified window.
        ''' </summary>
        ''' <param name="SourceDimensions">Dimensions to be filtered.</param>
        ''' <param name="sourceWindow">Window to which filtering is applied.</param>
        ''' <remarks>
        ''' The project's standard filter is typically expressed as the visibility and/or locked
        ''' status of those dimensions in the current window, determined by the designer.
        ''' </remarks>
        Public Shared Sub ApplyStandardFilteringToAllDimensions(ByVal SourceDimensions As DimensionList, ByVal sourceWindow As AWindow)
            For Each sourceDimension As Dimension In SourceDimensions
                ApplyStandardFiltering(sourceDimension, sourceWindow)
            Next
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the dimensions in the current window.
        ''' Procedure does not recurse into subunits.
        ''' </summary>
        ''' <param name="SourceWindow">Window to which filtering is applied.</param>
        ''' <remarks>
        ''' The project's standard filter is typically expressed as the visibility and/or locked
        ''' status of those dimensions in the current window, determined by the designer.
        ''' </remarks>
        Public Shared Sub ApplyStandardFilteringToAllDimensions(ByVal SourceWindow As AWindow)
            'use overload to filter all of the projects standard dimensions
            ApplyStandardFilteringToAllDimensions(SourceWindow.Dimensions, SourceWindow)
        End Sub

        ''' <summary>
        ''' Applies the project's standard filtering to the dimensions in the current window.
        ''' </summary>
        ''' <param name="SourceWindow">Window to which filtering is applied.</param>
        ''' <param name="CheckSubUnits">
        ''' True to filter the sub-units (yuck), false otherwise.</param>
        ''' <remarks>
        ''' The project's standard filter is typically expressed as the visibility and/or locked
        ''' status of those dimensions in the current window, determined by the designer.
        ''' </remarks>
        Public Shared Sub ApplyStandardFilteringToAllDimensions(ByVal SourceWindow As AWindow, ByVal CheckSubUnits As Boolean)
            'use overload to filter all of the projects standard dimensions
            ApplyStandardFilteringToAllDimensions(SourceWindow.Dimensions, SourceWindow)

            'check subunits
            If CheckSubUnits Then
                ' As with questions, the parent's dimensions are filtered before each sub-unit,
                ' and the recursion continues into nested sub-units.
                For Each sourceSubWindow As AWindow In SourceWindow.SubUnits
                    ApplyStandardFilteringToAllDimensions(sourceSubWindow, CheckSubUnits)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sets the value for the indicated dimension and changes its AnsweredBy to
        ''' AnsweredBy.User.
        ''' </summary>
        ''' <param name="SourceDimension">Dimension to set value for.</param>
        ''' <param name="Value">Value to set.</param>
        ''' <returns>True if the value was set, false otherwise.</returns>
        Public Shared Function SetDimensionValue(ByVal SourceDimension As Dimension, ByVal Value As Single) As Boolean
            ' Returning False on Nothing lets callers tell a missing dimension apart from a
            ' successful set.
            If SourceDimension Is Nothing Then Return False
            ' The value is always recorded as answered by the user. This holds even when this
            ' helper sets the value as part of a rule.
            SourceDimension.SetValueAndAnsweredBy(Value, AnsweredBy.User)
            Return True
        End Function

        ''' <summary>
        ''' Sets the value for the indicated dimension (if found in the window) and changes
        ''' its AnsweredBy to AnsweredBy.User.
        ''' </summary>
        ''' <param name="SourceWindow">Window in which to find DimensionName.</param>
        ''' <param name="DimensionName">Backend name of dimension whose value should be set.</param>
        ''' <param name="Value">Value to set DimensionName to.</param>
        ''' <returns>True if the value was set, false otherwise.</returns>
        Public Shared Function SetDimensionValue(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal Value As Single) As Boolean
            ' The existence check comes first so a missing name returns False instead of indexing
            ' the collection.
            If DimensionExists(SourceWindow, DimensionName) = False Then Return False
            Return SetDimensionValue(SourceWindow.Dimensions(DimensionName), Value)
        End Function

        ''' <summary>
        ''' Sets the value of the indicated dimension (if found in the window) and changes
        ''' its AnsweredBy to AnsweredBy.User in all windows of the Windowset.
        ''' </summary>
        ''' <param name="SourceWindowset">Windowset in which to find DimensionName.</param>
        ''' <param name="DimensionName">Backend name of dimension whose value should be set.</param>
        ''' <param name="Value">Value to set DimensionName to.</param>
        ''' <returns>True if the value was set, false otherwise.</returns>
        Public Shared Function SetDimensionValue(ByVal SourceWindowset As AWindowset, ByVal DimensionName As String, ByVal Value As Single) As Boolean
            ' The name is checked on the windowset before indexing its Dimensions.
            If DimensionExists(SourceWindowset, DimensionName) = False Then Return False
            Return SetDimensionValue(SourceWindowset.Dimensions(DimensionName), Value)
        End Function

        ''' <summary>
        ''' Filter a question's visibility.
        ''' </summary>
        ''' <param name="SourceQuestion">Question to filter.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceQuestion As Question, ByVal Visible As Boolean)
            SourceQuestion.Visible = Visible
        End Sub

        ''' <summary>
        ''' Filter a dimension's visibility.
        ''' </summary>
        ''' <param name="SourceDimension">Dimension to filter.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceDimension As Dimension, ByVal Visible As Boolean)
            SourceDimension.Visible = Visible
        End Sub

        ''' <summary>
        ''' Filter a dimension answer's visibility.
        ''' </summary>
        ''' <param name="SourceAnswer">Answer to filter.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceAnswer As Answer, ByVal Visible As Boolean)
            SourceAnswer.Visible = Visible
        End Sub

        ''' <summary>
        ''' Filter a dimension's visibility in a Window.
        ''' </summary>
        ''' <param name="SourceWindow">Window in which filtering is to be applied.</param>
        ''' <param name="DimensionName">Backend name of dimension whose value is to be filtered.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal Visible As Boolean)
            ' A name that is not found is ignored silently, with no result returned.
            If DimensionExists(SourceWindow, DimensionName) Then _
               SetVisibility(SourceWindow.Dimensions(DimensionName), Visible)
        End Sub

        ''' <summary>
        ''' Filter a question visibility.
        ''' </summary>
        ''' <param name="SourceQuestionGroup">QuestionGroup in which filtering is to be applied.</param>
        ''' <param name="QuestionName">Backend name of question whose value is to be filtered.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal Visible As Boolean)
            ' A missing question name is ignored, just as a missing dimension name is above.
            If QuestionExists(SourceQuestionGroup, QuestionName) Then _
                SetVisibility(SourceQuestionGroup.Questions(QuestionName), Visible)
        End Sub

        ''' <summary>
        ''' Filter a question answer's visibility.
        ''' </summary>
        ''' <param name="SourceQuestion">Question containing the answer to filter.</param>
        ''' <param name="AnswerName">Backend name of answer whose visibility is to be filtered.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceQuestion As Question, ByVal AnswerName As String, ByVal Visible As Boolean)
            ' Only answers found on the question are changed, and missing names are ignored.
            If AnswerExists(SourceQuestion, AnswerName) Then _
                SetVisibility(SourceQuestion.Answers(AnswerName), Visible)
        End Sub

        ''' <summary>
        ''' Filter a dimension answer visibility
        ''' </summary>
        ''' <param name="SourceDimension">Dimension in which filtering is to be applied.</param>
        ''' <param name="AnswerName">Backend name of answer whose value is to be filtered.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceDimension As Dimension, ByVal AnswerName As String, ByVal Visible As Boolean)
            ' A missing answer name leaves the dimension's answers untouched.
            If AnswerExists(SourceDimension, AnswerName) Then SetVisibility(SourceDimension.Answers(AnswerName), Visible)
        End Sub

        ''' <summary>
        ''' Filter a question visibility
        ''' </summary>
        ''' <param name="SourceWindow">Window in which filtering is to be applied.</param>
        ''' <param name="QuestionGroupName">Backend name of the QuestionGroup containing the question whose value is to be filtered.</param>
        ''' <param name="QuestionName">Backend name of question whose value is to be filtered.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal Visible As Boolean)
            ' Nothing happens when the group name is not found in the window.
            If QuestionGroupExists(SourceWindow, QuestionGroupName) Then _
                SetVisibility(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, Visible)
        End Sub

        ''' <summary>
        ''' Sets the visibility of the indicated answer (if found in the window).
        ''' </summary>
        ''' <param name="SourceWindowset">Windowset in which to find the dimension and answer.</param>
        ''' <param name="DimensionName">Backend name of dimension whose answer is to be filtered visible.</param>
        ''' <param name="AnswerName">Backend name of answer to be filtered visible.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks>
        ''' This method filters the indicated answer visible for all windows of the Windowset;
        ''' see the other overload for filtering invisible in only one window.
        ''' </remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindowset As AWindowset, ByVal DimensionName As String, ByVal AnswerName As String, ByVal Visible As Boolean)
            If DimensionExists(SourceWindowset, DimensionName) Then _
                SetVisibility(SourceWindowset.Dimensions(DimensionName), AnswerName, True)
        End Sub

        ''' <summary>
        ''' Filter a question answer visibility
        ''' </summary>
        ''' <param name="SourceQuestionGroup">QuestionGroup in which filtering is to be applied.</param>
        ''' <param name="QuestionName">Backend name of question containing the answer whose value is to be filtered.</param>
        ''' <param name="AnswerName">Backend name of answer whose value is to be filtered.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal AnswerName As String, ByVal Visible As Boolean)
            ' A missing question name leaves the group unchanged.
            If QuestionExists(SourceQuestionGroup, QuestionName) Then _
                SetVisibility(SourceQuestionGroup.Questions(QuestionName), AnswerName, Visible)
        End Sub

        ''' <summary>
        ''' Filter a question answer visibility
        ''' </summary>
        ''' <param name="SourceWindow">Window in which filtering is to be applied.</param>
        ''' <param name="QuestionGroupName">Backend name of questionGroup containing the question whose value is to be filtered.</param>
        ''' <param name="QuestionName">Backend name of question containing the answer whose value is to be filtered.</param>
        ''' <param name="AnswerName">Backend name of answer whose value is to be filtered.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal AnswerName As String, ByVal Visible As Boolean)
            If QuestionGroupExists(SourceWindow.QuestionGroups(QuestionGroupName)) Then _
                SetVisibility(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, AnswerName, Visible)
        End Sub

        ''' <summary>
        ''' Filters a dimension answer's visibility in all windows in a WindowGroup.
        ''' </summary>
        ''' <param name="SourceWindowGroup">WindowGroup in which filtering is to be applied.</param>
        ''' <param name="DimensionName">Backend name of dimension whose answer's visibility is to be filtered.</param>
        ''' <param name="AnswerName">Backend name of the answer whose visibility is to be filtered.</param>
        ''' <param name="Visible">True to filter visible, false to filter invisible.</param>
        ''' <remarks>
        ''' This method filters all answers visible; see other overloads for filtering invisible
        ''' or filtering visible in just one window.
        ''' </remarks>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindowGroup As AWindowGroup, ByVal DimensionName As String, ByVal AnswerName As String, ByVal Visible As Boolean)
            If DimensionExists(SourceWindowGroup, DimensionName) Then _
                SetVisibility(SourceWindowGroup.Dimensions(DimensionName), AnswerName, True)
        End Sub

        ''' <summary>
        ''' Returns True if the window supports TipToTip dimensions
        ''' </summary>
        ''' <param name="SourceDimension"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsTipToTipDimension(ByVal SourceDimension As Dimension) As Boolean
            ' The answer depends only on the backend name mapping above.
            If GetTipToTipDimensionMeasurementType(SourceDimension) <> MeasurementTypes.UnDefined Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Determines the measurement type of a TipToTip dimension from its backend name.
        ''' </summary>
        ''' <param name="SourceDimension">Dimension to check.</param>
        ''' <returns>The measurement type, or MeasurementTypes.UnDefined if the dimension is not a TipToTip dimension.</returns>
        Public Shared Function GetTipToTipDimensionMeasurementType(ByVal SourceDimension As Dimension) As MeasurementTypes
            ' Select Case on strings compares in binary mode here, because no Option Compare is
            ' set. Backend names must match exactly, including case, spaces and hyphens.
            Select Case SourceDimension.BackendName
                Case "TipToTip Width"
                    Return MeasurementTypes.Width
                Case "TipToTip Height"
                    Return MeasurementTypes.Height
                Case "TipToTip Short Side"
                    Return MeasurementTypes.ShortSide
                Case "TipToTip Head Length"
                    Return MeasurementTypes.HeadLength
                Case "TipToTip Pitch Offset"
                    Return MeasurementTypes.PitchOffset
                Case "TipToTip Roof Pitch Entry"
                    Return MeasurementTypes.RoofPitchEntry
                Case "TipToTip Roof Pitch Rise"
                    Return MeasurementTypes.RoofPitchRise
                Case "TipToTip Roof Pitch Run"
                    Return MeasurementTypes.RoofPitchRun
                Case "TipToTip Radius"
                    Return MeasurementTypes.Radius
                Case "TipToTip Minor Radius"
                    Return MeasurementTypes.MinorRadius
                Case "TipToTip Major Radius"
                    Return MeasurementTypes.MajorRadius
                Case "TipToTip X-Axis"
                    Return MeasurementTypes.XAxis
                Case "TipToTip Y-Axis"
                    Return MeasurementTypes.YAxis
                Case "TipToTip Facing"
                    Return MeasurementTypes.Facing
            End Select

            ' Any backend name not listed maps to UnDefined, which IsTipToTipDimension reads as
            ' not TipToTip.
            Return MeasurementTypes.UnDefined
        End Function

#End Region

#Region " Object Filtering "

#Region " FilterShared "

        Private Shared Sub FilterShared(ByVal sourceQuestionOrDimension As ICommonQAndA, ByVal visible As Boolean, ByVal locked As Boolean)
            ' A Nothing target is ignored. The lookup overloads below rely on this when a name
            ' yields Nothing.
            If sourceQuestionOrDimension Is Nothing Then Exit Sub

            'this line should work, but the filters don't seem to work the first time.
            sourceQuestionOrDimension.Visible = visible
            ' Locked is set after Visible, and both are always written together. A call cannot
            ' change one without overwriting the other.
            sourceQuestionOrDimension.Locked = locked

        End Sub

#End Region

#Region " Filter Question "


        Public Overloads Shared Sub Filter(ByVal sourceQuestion As Question, ByVal visible As Boolean, ByVal locked As Boolean)
            FilterShared(sourceQuestion, visible, locked)
        End Sub

#End Region

#Region " Filter Dimension "

        Public Overloads Shared Sub Filter(ByVal sourceDimension As Dimension, ByVal visible As Boolean, ByVal locked As Boolean)
            FilterShared(sourceDimension, visible, locked)
        End Sub

        Public Overloads Shared Sub Filter(ByVal sourceWindow As AWindow, ByVal dimensionName As String, ByVal visible As Boolean, ByVal locked As Boolean)
            ' Only the window is checked for Nothing. Whatever the name lookup yields is passed
            ' on, and FilterShared ignores a Nothing result.
            If sourceWindow IsNot Nothing Then _
                Filter(sourceWindow.Dimensions(dimensionName), visible, locked)
        End Sub

        Public Overloads Shared Sub Filter(ByVal sourceWindowSet As AWindowset, ByVal dimensionName As String, ByVal visible As Boolean, ByVal locked As Boolean)
            ' The windowset's Dimensions collection is filtered through the same Nothing-tolerant
            ' path.
            If sourceWindowSet IsNot Nothing Then _
                Filter(sourceWindowSet.Dimensions(dimensionName), visible, locked)
        End Sub

#End Region

#Region " Filter Question Group "

        Public Overloads Shared Sub Filter(ByVal sourceQuestionGroup As QuestionGroup, ByVal questionName As String, ByVal visible As Boolean, ByVal locked As Boolean)
            ' A Nothing result from the question lookup is ignored by FilterShared.
            If sourceQuestionGroup IsNot Nothing Then _
                Filter(sourceQuestionGroup.Questions(questionName), visible, locked)
        End Sub

        Public Overloads Shared Sub Filter(ByVal sourceWindow As AWindow, ByVal questionGroupName As String, ByVal questionName As String, ByVal visible As Boolean, ByVal locked As Boolean)
            ' The group lookup result is passed on. The QuestionGroup overload then checks it for
            ' Nothing before looking up the question.
            If sourceWindow IsNot Nothing Then _
                Filter(sourceWindow.QuestionGroups(questionGroupName), questionName, visible, locked)
        End Sub

#End Region

#End Region

#Region " Dimension Answer State "

        ''' <summary>
        ''' Determine if this dimension's answer is custom or not.
        ''' </summary>
        ''' <param name="sourceAnswer">Source answer.</param>
        ''' <returns></returns>
        Public Shared Function DimensionAnswerIsCustom(ByVal sourceAnswer As Answer) As Boolean
            Return IsCustomAnswer(sourceAnswer)
        End Function

        ''' <summary>
        ''' Determine if this dimension's answer is custom or not.
        ''' </summary>
        ''' <param name="sourceDimension">Source dimension.</param>
        ''' <returns></returns>
        Public Shared Function DimensionAnswerIsCustom(ByVal sourceDimension As Dimension) As Boolean
            ' A missing dimension is reported as custom. This is the opposite of
            ' CustomMullCallSizeAnswer, which returns False for Nothing.
            If (sourceDimension Is Nothing) Then Return True
            Return IsCustomAnswer(sourceDimension.CurrentAnswer)
        End Function

        ''' <summary>
        ''' Check whether a particular dimension has a custom answer
        ''' </summary>
        ''' <param name="sourceWindowset"></param>
        ''' <param name="dimensionName">Backend Name of the dimension to check</param>
        ''' <param name="allDimensions">Whether or not all windows must have a custom answer - True to return if 'ALL' windows have custom answer and False to return if 'ANY' window has custom answer</param>
        ''' <returns>Depending on the value of 'allDimensions' parameter, returns whether all or any of the dimensions have a custom answer</returns>
        ''' <remarks>Returns False if 'sourceWindowset' is Nothing</remarks>
        Public Shared Function DimensionAnswerIsCustom(ByVal sourceWindowset As AWindowset, ByVal dimensionName As String, ByVal allDimensions As Boolean) As Boolean
            ' A Nothing windowset gives False in both modes.
            If sourceWindowset Is Nothing Then Return False

            Dim foundAnyCustom As Boolean = False
            ' This starts as True, so a windowset with no windows returns True when allDimensions
            ' is True and False otherwise.
            Dim foundNotAllCustom As Boolean = True
            Dim foundCustom As Boolean = False

            For Each win As AWindow In sourceWindowset.Windows
                ' A dimension that is Nothing, or that has no current answer, counts as custom
                ' through the Dimension overload. This affects both the ALL and ANY results.
                foundCustom = DimensionAnswerIsCustom(win.Dimensions(dimensionName))
                foundAnyCustom = foundAnyCustom OrElse foundCustom
                foundNotAllCustom = foundNotAllCustom AndAlso foundCustom
            Next

            If allDimensions Then
                Return foundNotAllCustom
            End If

            Return foundAnyCustom
        End Function

        ''' <summary>
        ''' Determines if the answer is custom or not.
        ''' </summary>
        ''' <param name="answer">Answer to check.</param>
        ''' <returns>True if answer is custom, false otherwise.</returns>
        Public Shared Function IsCustomAnswer(ByVal answer As Answer) As Boolean
            ' A missing answer is treated as custom, so a dimension with no current answer reads
            ' as custom.
            If answer Is Nothing Then Return True
            ' Only an exact FloatValue of -99 is custom. -99 is exactly representable as a Single,
            ' so the equality test holds.
            Return answer.FloatValue = -99
        End Function

#End Region

#Region " Dimension State "

        ''' <summary>
        ''' The display name changes only when the dimension exists. A Nothing dimension is ignored.
        ''' </summary>
        Public Shared Sub SetDisplayName(ByVal sourceDimension As Dimension, ByVal name As String)
            If sourceDimension IsNot Nothing Then
                sourceDimension.DisplayName = name
            End If
        End Sub

#End Region

#Region " Dimension Call Size Answer "

        Public Overloads Shared Function GetCallSizeAnswer(ByVal SourceWindow As AWindow, ByVal type As MeasurementTypes, ByVal sourceDimension As Dimension) As Answer
            ' By default the window size is not capped to the largest visible answer.
            Return GetCallSizeAnswer(SourceWindow, type, sourceDimension, False)

        End Function

        ''' <summary>
        ''' sourceWindow is used without a Nothing check, so callers must pass a window.
        ''' </summary>
        Public Overloads Shared Function GetCallSizeAnswer(ByVal sourceWindow As AWindow, ByVal type As MeasurementTypes, ByVal sourceDimension As Dimension, ByVal useLargestForOversized As Boolean) As Answer
            Dim returnCallSizeAnswer As Answer = Nothing
            Dim answerBackendName As String = Nothing
            Dim callSize As Single

            'get call size
            Select Case type
                ' Only Width and Height set callSize. Any other type leaves it at 0 before the
                ' lookup.
                Case MeasurementTypes.Width
                    callSize = sourceWindow.Width
                Case MeasurementTypes.Height
                    callSize = sourceWindow.Height
            End Select

            'evaluate largest answer for oversized call size case
            If useLargestForOversized Then
                ' The search starts at Single.MinValue so that any visible answer replaces it.
                ' With no visible answers, the value stays negative and the cap below is skipped.
                Dim largestAnswer As Single = Single.MinValue
                Dim dimension As Dimension = sourceWindow.Dimensions.FindByType(type)

                If dimension IsNot Nothing Then
                    For Each answer As Answer In dimension.Answers.GetVisibleAnswers
                        largestAnswer = Math.Max(largestAnswer, answer.FloatValue)
                    Next
                    'reset call size to largest answer if needed
                    If largestAnswer > 0 AndAlso callSize > largestAnswer Then
                        callSize = largestAnswer
                    End If
                End If
            End If

            ' The current answer's backend name is passed along when there is one. With no
            ' dimension or no current answer, Nothing is passed instead.
            If sourceDimension IsNot Nothing Then
                If sourceDimension.CurrentAnswer IsNot Nothing Then
                    answerBackendName = sourceDimension.CurrentAnswer.BackendName
                End If
            End If

            returnCallSizeAnswer = sourceWindow.GetCallSizeAnswer(type, answerBackendName, callSize)

            Return returnCallSizeAnswer
        End Function

#End Region

#Region " QuestionAnswer Dimension Offset "

#Region " Vendor WF "


        Public Shared Function DoorVendorWF_GetQADimensionOffsets(ByVal sourceWindow As AWindow) As OffsetSettings
            'return value
            Dim offsets As New OffsetSettings()

            ' The first call's result replaces the OffsetSettings created above. The call-to-frame
            ' offsets are then combined into it through the OffsetSettings + operator. The
            ' cut-down offsets have already gone through GenerateInverseOffsetSettings, while the
            ' call-to-frame offsets have not.
            offsets = DoorVendorWF_GetQADimensionOffsets(sourceWindow, VendorWFOffsetTypes.CutDownQA)
            ' Height and width results from the two question sets are combined into one
            ' OffsetSettings.
            offsets += DoorVendorWF_GetQADimensionOffsets(sourceWindow, VendorWFOffsetTypes.CallToFrameQA)

            Return offsets
        End Function

        ''' <summary>
        ''' A type not handled by the Select Case returns a new, unchanged OffsetSettings.
        ''' </summary>
        Public Shared Function DoorVendorWF_GetQADimensionOffsets(ByVal sourceWindow As AWindow, ByVal type As VendorWFOffsetTypes) As OffsetSettings
            'get settings on current window
            Dim dimensionSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(sourceWindow)

            'return value
            Dim offsets As New OffsetSettings()

            'temp question
            Dim question As Question = Nothing

            Select Case type
                ' The offsets here come from the window's DimensionWorkflowSettingsTS rather than
                ' from fixed question names.
                Case VendorWFOffsetTypes.TableBased

                    ' Every key in QuestionOffsets is looked up across all question groups of the
                    ' window, so several questions can add to the same side.
                    For Each questionName As String In dimensionSettings.QuestionOffsets.Keys
                        'get question
                        question = sourceWindow.QuestionGroups.FindQuestion(questionName)

                        'if found and answered
                        If question IsNot Nothing AndAlso question.CurrentAnswer IsNot Nothing Then
                            ' The setting only applies when the current answer's backend name
                            ' equals AnswerName exactly. An unanswered question, or one the groups
                            ' cannot find, adds nothing.
                            Dim questionOffsetType As DimensionWorkflowSettingsTS.QuestionOffsetType = dimensionSettings.QuestionOffsets(questionName)
                            'does answer equal leaf name
                            If question.CurrentAnswer.BackendName = questionOffsetType.AnswerName Then
                                ' Only Width and Height entries change the offsets. A matching
                                ' entry with any other measurement type is skipped.
                                Select Case questionOffsetType.MeasurementType
                                    Case MeasurementTypes.Width
                                        ' The width offset is split evenly between the two sides.
                                        ' For example, a matching entry with Value 3 adds 1.5 to
                                        ' LeftSideOffset. A second matching width entry with Value
                                        ' 1 brings it to 2.0.
                                        offsets.LeftSideOffset += questionOffsetType.Value / 2.0F
                                        ' Right is copied from Left rather than added to
                                        ' separately, so both sides carry the same running total
                                        ' after each match.
                                        offsets.RightSideOffset = offsets.LeftSideOffset
                                    Case MeasurementTypes.Height
                                        ' Height entries work the same way on top and bottom. A
                                        ' Value of 5 adds 2.5 to TopOffset, and BottomOffset is
                                        ' then set to match.
                                        offsets.TopOffset += questionOffsetType.Value / 2.0F
                                        offsets.BottomOffset = offsets.TopOffset
                                End Select
                            End If
                        End If
                    Next

                Case VendorWFOffsetTypes.CutDownQA

                    'get question
                    Dim questionGroup As QuestionGroup = sourceWindow.QuestionGroups.Item("Dimensional Options")
                    If questionGroup IsNot Nothing Then
                        question = questionGroup.Questions.Item("Door Cut Down Value")
                    End If

                    'set value if found
                    If question IsNot Nothing AndAlso question.CurrentFloatValue > 0.0 Then
                        'set value - split half to each side
                        offsets.TopOffset = question.CurrentFloatValue / 2.0F
                    End If

                    ' Bottom is copied even when the question is missing or not positive, so top
                    ' and bottom always end up equal.
                    offsets.BottomOffset = offsets.TopOffset

                    ' The variable is cleared so a missing width question cannot reuse the height
                    ' question found above.
                    question = Nothing
                    If questionGroup IsNot Nothing Then
                        question = questionGroup.Questions("Door Cut Down Width Value")
                    End If

                    'set value if found
                    If question IsNot Nothing AndAlso question.CurrentFloatValue > 0.0 Then
                        'set value - split half to each side
                        offsets.RightSideOffset = question.CurrentFloatValue / 2.0F
                    End If

                    offsets.LeftSideOffset = offsets.RightSideOffset

                    ' This runs on the finished cut-down offsets, after all four sides are set. It
                    ' is not applied in the TableBased or CallToFrameQA cases.
                    offsets = offsets.GenerateInverseOffsetSettings()

                Case VendorWFOffsetTypes.CallToFrameQA

                    'get question
                    Dim questionGroup As QuestionGroup = sourceWindow.QuestionGroups.Item("Dimensional Options")
                    If questionGroup IsNot Nothing Then
                        question = questionGroup.Questions.Item("Call Height to Frame Offset")
                    End If

                    'set value if found
                    If question IsNot Nothing Then
                        'set value - split half to each side
                        offsets.TopOffset = question.CurrentFloatValue / 2.0F
                    End If

                    offsets.BottomOffset = offsets.TopOffset

                    ' The variable is cleared so the height question is not reused when the width
                    ' question is absent.
                    question = Nothing
                    If questionGroup IsNot Nothing Then
                        question = questionGroup.Questions.Item("Call Width to Frame Offset")
                    End If

                    'set value if found
                    If question IsNot Nothing Then
                        'set value - split half to each side
                        offsets.RightSideOffset = question.CurrentFloatValue / 2.0F
                    End If

                    offsets.LeftSideOffset = offsets.RightSideOffset

            End Select

            Return offsets
        End Function

#End Region

#End Region

#Region " Getters "

        ''' <summary>
        ''' Determines an unanswered answer.
        ''' </summary>
        ''' <param name="sourceDimension">Dimension to return unanswered answer for.</param>
        ''' <returns>Unanswered answer, or nothing if none found.</returns>
        <Obsolete("This method is deprecated, use GetUnansweredAnswer() instead.")> _
        Public Shared Function GetUnansweredDimensionAnswer(ByVal sourceDimension As Dimension) As Answer
            Return GetUnansweredAnswer(sourceDimension)
        End Function
        ''' <summary>
        ''' Determines an unanswered answer.
        ''' </summary>
        ''' <param name="commonQAndA">Question or Dimension to return unanswered answer for.</param>
        ''' <returns>Unanswered answer, or nothing if none found.</returns>
        Public Shared Function GetUnansweredAnswer(ByVal commonQAndA As ICommonQAndA) As Answer
            Dim returnValue As Answer = Nothing
            If commonQAndA IsNot Nothing Then
                For Each answer As Answer In commonQAndA.Answers
                    ' The first visible blank answer in list order wins. Hidden blank answers are
                    ' ignored, and Nothing is returned if none is visible.
                    If answer.Visible AndAlso answer.IsBlankAnswer Then
                        returnValue = answer
                        Exit For
                    End If
                Next
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Determine the custom call size answer.
        ''' </summary>
        ''' <param name="callSizeDimension">Call size dimension.</param>
        ''' <returns>Custom call size answer, or Nothing if could not be located.</returns>
        ''' <remarks>
        ''' There may only be a single visible custom call size answer, therefore only
        ''' one return value is possible.
        ''' </remarks>
        Public Shared Function GetCustomCallSize(ByVal callSizeDimension As ICommonQAndA2) As Answer
            Dim returnValue As Answer = Nothing
            If callSizeDimension IsNot Nothing Then
                For Each answer As Answer In callSizeDimension.Answers
                    'get custom answer
                    If answer.FloatValue = -99 AndAlso answer.Visible Then
                        returnValue = answer
                        Exit For
                    End If
                Next
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Checks whether the given Dimension is set as Custom
        ''' </summary>
        ''' <param name="sourceWindow">The parent window</param>
        ''' <param name="callDimension">The size dimension to be checked</param>
        ''' <returns>True if the Dimension is set as custom else False</returns>
        ''' <remarks></remarks>
        Public Shared Function CustomCallSize(ByVal sourceWindow As AWindow, ByVal callDimension As Dimension) As Boolean

            'return false if user selects customcallsize but the parent window is nothing
            If sourceWindow Is Nothing Then Return False

            'return false if user selects customcallsize but the size dimension is nothing
            If callDimension Is Nothing Then Return False

            'return false if user selects a standard call size for the mull windows
            If callDimension.Value <> -99 Then

                Return False

            Else

                Return True

            End If

        End Function

#End Region

#Region " Mull Questions "

        Public Shared Function CustomMullCallSizeAnswer(ByVal sourceAnswer As Answer) As Boolean
            If sourceAnswer IsNot Nothing Then
                'check to make sure that the answer is custom by comparing the backendname and the float value
                If sourceAnswer.BackendName <> "Custom Mull-98" AndAlso sourceAnswer.FloatValue <> -98 Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' A Nothing dimension, or one whose current answer is Nothing, gives False.
        ''' </summary>
        Public Shared Function CustomMullCallSizeAnswer(ByVal sourceDimension As Dimension) As Boolean
            If sourceDimension IsNot Nothing Then
                Return CustomMullCallSizeAnswer(sourceDimension.CurrentAnswer)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' To get the non blank and the only standard answer in the Mull Call Size dimension
        ''' </summary>
        ''' <param name="sourceDimension">The Mull Call Size Dimension</param>
        ''' <returns>Non blank and the only standard answer in the Mull Call Size dimension</returns>
        ''' <remarks></remarks>
        Public Shared Function GetStandardCallSizeAnswerForCustomMullCallSizeAnswer(ByVal sourceDimension As Dimension) As Answer
            ' This returns an answer only when exactly one visible answer is positive and not
            ' blank. With none it returns Nothing.
            Dim returnValue As Answer = Nothing
            If sourceDimension IsNot Nothing Then
                Dim standardAnswerCounter As Integer = 0
                For Each answer As Answer In sourceDimension.Answers.GetVisibleAnswers()
                    ' Zero and negative answers are excluded, along with the blank answer, so
                    ' custom answers such as -99 or -98 are never counted as standard.
                    If answer.FloatValue > 0 AndAlso Not answer.IsBlankAnswer Then
                        returnValue = answer
                        standardAnswerCounter += 1
                    End If
                    'If Number of standard answers in dimension is greater than 1 set the value as nothing
                    'The answer should be blank if number of standard answers is greater than 1
                    If standardAnswerCounter > 1 Then
                        Return Nothing
                    End If
                Next
            End If
            Return returnValue
        End Function

#End Region

#Region " Desired Size Dimension "

        Public Shared Function GetDesiredSizeDimNames() As List(Of String)
            ' A new list is built on each call, so callers may change it without affecting later
            ' calls.
            Dim sizeDimNames As New List(Of String)

            sizeDimNames.Add("Desired Width")
            sizeDimNames.Add("Desired Height")
            sizeDimNames.Add("Desired TipToTip Width")
            sizeDimNames.Add("Desired TipToTip Height")

            Return sizeDimNames
        End Function

#End Region

#Region " Question "

        Public Shared Function GetQuestionFloatValue(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Single
            If SourceWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                Dim question As Question = Nothing

                ' A missing group or question falls through to -1, the same result as a failed
                ' parse.
                questionGroup = SourceWindow.QuestionGroups.Item(QuestionGroupName)
                If Not questionGroup Is Nothing Then
                    question = questionGroup.Questions.Item(QuestionName)
                End If

                If question IsNot Nothing Then
                    Return GetQuestionFloatValue(question)
                End If
            End If

            ' A Nothing window also gives -1.
            Return -1
        End Function

        ''' <summary>
        ''' Gets or tries to parse the question value, based on the question type
        ''' to a single (float).  If this fails then -1 is returned.  Generally
        ''' used for Text questions if you want to convert the text to a single;
        ''' '-1' is typically considered invalid.
        ''' </summary>
        ''' <param name="sourceQuestion"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetQuestionFloatValue(ByVal sourceQuestion As Question) As Single
            If sourceQuestion IsNot Nothing Then
                Select Case sourceQuestion.QuestionType
                    ' Numeric question types return CurrentFloatValue directly, with no parsing.
                    Case QuestionTypes.FloatingPoint, QuestionTypes.Increment
                        Return sourceQuestion.CurrentFloatValue
                    Case Else
                        Dim returnValue As Single
                        'try to parse the value
                        Dim value As String = sourceQuestion.CurrentStringValue
                        ' The text is parsed with NumberStyles.Float under the invariant culture.
                        ' "1.5" parses to 1.5, but "1,5" fails because thousands separators are
                        ' not allowed, and the method then returns -1.
                        If Single.TryParse(value, Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, returnValue) Then
                            Return returnValue
                        End If
                End Select
            End If

            ' -1 is also returned for a Nothing question. Callers cannot tell this apart from a
            ' question whose real value is -1.
            Return -1
        End Function

#End Region

    End Class
End Class
