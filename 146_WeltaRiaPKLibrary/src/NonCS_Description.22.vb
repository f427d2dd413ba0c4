' Builds a flat, keyed collection of question-and-answer items (EDIItem) from a configured order,
' covering windows and their sub-units, window and windowset dimensions, question groups, grilles,
' windowset layout questions, wrapping questions and mulls. The public gather methods walk this
' object graph top-down, and the window walk recurses into sub-units. Each section is preceded by
' an overridable begin-identifier hook, so a subclass can insert its own marker items at fixed
' points in the sequence. Every item is created through an EDIString_BuildEDIItem overload and
' added to the shared QAValues dictionary under its Key, in traversal order.
' EDIString_MassageQAValues then applies show, hide and rename override tables to a single item,
' and two private helpers copy remake, original order number and room-location answers onto the
' shared common object.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Globalization
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.BuildingBlockInterface.BusinessProcess
Imports ZALDETIA.BuildingBlockInterface.Common
Imports _Parameter = ZALDETIA.BuildingBlockInterface.BusinessProcess.PK_Results._Status._Item._Parameter

Imports PKDataAccess

Partial Public Class NonCS_Description
    Inherits WeltaRia.VSAPKLibrary

#Region " PK30 Constants "
#End Region

    ''' <summary>
    ''' Pairs a window with a unit number; UnitNumber starts at -1 and the constructor always
    ''' overwrites it.
    ''' </summary>
    Private Class WindowInfo_DT

        Public Sub New(ByVal oWindow As WeltaRia.AWindow, ByVal UnitNumber As Integer)
            Me.oWindow = oWindow
            Me.UnitNumber = UnitNumber
        End Sub

        Public oWindow As WeltaRia.AWindow
        Public UnitNumber As Integer = -1
    End Class

    ''' <summary>
    ''' Pairs a windowset with a unit number, following the same pattern as WindowInfo_DT, where -1
    ''' is replaced by the constructor argument.
    ''' </summary>
    Private Class WindowsetInfo_DT

        Public Sub New(ByVal oWindowset As WeltaRia.AWindowset, ByVal UnitNumber As Integer)
            Me.oWindowset = oWindowset
            Me.UnitNumber = UnitNumber
        End Sub

        Public oWindowset As WeltaRia.AWindowset
        Public UnitNumber As Integer = -1
    End Class

#Region " EDIString Supporting Structures "

    ''' <summary>
    ''' Applies the override tables to one item in a fixed precedence. A hidden item can only be
    ''' made visible, through an add-group or add-question entry, and is otherwise left untouched. A
    ''' visible item is first checked against the remove tables, and the first match hides it. Only
    ''' a visible item that survives the remove checks gets its answer and question renames.
    ''' </summary>
    Public Overridable Sub EDIString_MassageQAValues(ByVal OverrideValues As EDIOverrides, _
                                                     ByRef Item As EDIItem)

        Dim oAnswerValue, oQuestionName, strValue As String

        'Check for Group begins to be shown first.!
        If Not Item.EDIShowItem Then
            strValue = ""
            ' Only the text "true" in any letter case counts, so a value such as "yes" or "1"
            ' leaves the item hidden.
            If OverrideValues.AddQuestionGroups.TryGetValue(Item.QuestionGroupName, strValue) Then
                If strValue.ToLower() = "true" Then
                    Item.EDIShowItem = True
                    ' Leaving here means an item revived by an add override skips the remove
                    ' checks and the renames, so an add entry beats a remove entry for the same
                    ' item.
                    Exit Sub
                End If
            End If

            strValue = ""
            If OverrideValues.AddQuestion.TryGetValue(Item.QuestionLookupKey, strValue) Then
                If strValue.ToLower() = "true" Then
                    Item.EDIShowItem = True
                    Exit Sub
                End If
            End If

            ' Reached only when no add override matched, so the item stays hidden and no rename is
            ' applied to it.
            If Item.EDIShowItem = False Then
                Exit Sub
            End If
        End If


        'Determine if we need to hide the Item
        strValue = ""
        ' The remove checks run in the order group, question, then specific answer, and the first
        ' "true" hides the item and ends the method.
        If OverrideValues.RemoveQuestionGroups.TryGetValue(Item.QuestionGroupName, strValue) Then
            If strValue.ToLower() = "true" Then
                Item.EDIShowItem = False
                Exit Sub
            End If
        End If

        strValue = ""
        If OverrideValues.RemoveQuestion.TryGetValue(Item.QuestionLookupKey, strValue) Then
            If strValue.ToLower() = "true" Then
                Item.EDIShowItem = False
                Exit Sub
            End If
        End If

        strValue = ""
        ' Keyed on the question-plus-answer lookup key, so only items currently holding that
        ' particular answer are hidden.
        If OverrideValues.RemoveQuestionAnswer.TryGetValue(Item.QuestionAnswerLookupKey, strValue) Then
            If strValue.ToLower() = "true" Then
                Item.EDIShowItem = False
                Exit Sub
            End If
        End If

        'Determine if we need to override the Item's current Answer.
        strValue = ""
        ' The rename value has the form "Question::Answer". For example, "Color::White" splits
        ' into two parts (UBound 1), which sets the question name to "Color" and the answer to
        ' "White". The value "::White" changes only the answer, and "Color::" clears the answer. A
        ' value with no separator (UBound 0), or with two separators (UBound 2), is ignored
        ' entirely.
        If OverrideValues.RenameQuestionAnswer.TryGetValue(Item.QuestionAnswerLookupKey, strValue) Then
            If strValue <> "" Then
                Dim NewAnswer() As String = Split(strValue, "::")
                If UBound(NewAnswer) = 1 Then
                    oQuestionName = NewAnswer(0)
                    oAnswerValue = NewAnswer(1)
                    If oQuestionName <> "" Then Item.EDIQuestionName = oQuestionName
                    Item.EDIAnswerValue = oAnswerValue
                End If
            End If
        End If

        'Check if we need to change the Item's Question Name
        oQuestionName = ""
        ' This runs after the answer rename, so a RenameQuestion entry replaces any question name
        ' set by a RenameQuestionAnswer entry; an empty rename value keeps the current name.
        If OverrideValues.RenameQuestion.TryGetValue(Item.QuestionLookupKey, oQuestionName) Then
            If oQuestionName <> "" Then
                Item.EDIQuestionName = oQuestionName
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds two fixed items for a top-level window: series and product type. Each answer is
    ''' replaced by the value Desc_OverrideValues returns for its display key. Sub-unit windows
    ''' return before anything is added, even though the description group is built first.
    ''' </summary>
    Public Overridable Sub EDIString_GatherWindowProperties(ByVal Window As WeltaRia.Window, ByVal common As WeltaRia.MIREVELCommon, ByRef QAValues As EDIDictionary)

        Dim oTempItem As EDIItem
        Dim oDescriptionGroup As New clsDescriptionGroup(common, "12", Me)

        If Window.SubUnitType <> SubUnitTypes.NotSpecified Then Exit Sub

        ' These settings shape the description group that is handed to Desc_OverrideValues for
        ' both items below.
        oDescriptionGroup.HeaderBackEndName = PRODUCT_SECTION_NAME
        oDescriptionGroup.RemoveDuplicates = False
        oDescriptionGroup.LocationPrefix = "Row"

        ' The series name is used as both the answer and the answer display. Only AnswerValue is
        ' then replaced by the "SeriesDisplay" override result; the answer display keeps the raw
        ' series name.
        oTempItem = EDIString_BuildEDIItem("Window Properties", "Series", "Series", _
                                           "Series", True, Window.SeriesName, Window.SeriesName)
        oTempItem.AnswerValue = Desc_OverrideValues("SeriesDisplay", oTempItem.AnswerValue, oDescriptionGroup, common, Nothing)
        QAValues.Add(oTempItem.Key, oTempItem)
        oTempItem = EDIString_BuildEDIItem("Window Properties", PRODUCT_SECTION_NAME, PRODUCT_SECTION_NAME, PRODUCT_SECTION_NAME, True, Window.ProductType.ToString(), Window.ProductType.ToString())
        oTempItem.AnswerValue = Desc_OverrideValues("ProductTypeDisplay", oTempItem.AnswerValue, oDescriptionGroup, common, Nothing)
        QAValues.Add(oTempItem.Key, oTempItem)

    End Sub

    ''' <summary>
    ''' Entry point for all windows. For each window it works out a unit index, calls the window
    ''' begin hook with it, and then runs the recursive per-window gather.
    ''' </summary>
    Public Overridable Sub EDIString_GatherWindowQA(ByVal Common As WeltaRia.MIREVELCommon, _
                                                    ByRef QAValues As EDIDictionary)

        Dim i As Integer
        For i = 0 To Common.Windows.Count - 1
            Dim oWindow As WeltaRia.AWindow = Common.Windows.Item(i)
            ' The index defaults to the window's position in Common.Windows. When the window's
            ' parent windowset holds a different number of windows, the index becomes the window's
            ' position inside that windowset instead, matched by reference. For example, with five
            ' windows split into sets of 3 and 2, the fourth window (i = 3) gets iUnit 0. If the
            ' window is not found in its parent set, i is kept.
            Dim iUnit As Integer = i
            If oWindow.ParentWindowset.Windows.Count <> Common.Windows.Count Then
                For iCVWidx As Integer = 0 To oWindow.ParentWindowset.Windows.Count - 1
                    Dim oCVWin As WeltaRia.AWindow = oWindow.ParentWindowset.Windows.Item(iCVWidx)
                    If oWindow Is oCVWin Then
                        iUnit = iCVWidx
                        Exit For
                    End If
                Next
            End If
            EDIString_AddWindowBeginIdentifier(oWindow, iUnit, QAValues)
            EDIString_GatherWindowQA(oWindow, Common, QAValues)
        Next

    End Sub

    ''' <summary>
    ''' Gathers one window in a fixed order: sub-unit hook (sub-units only), property hook and
    ''' properties, dimension hook and dimensions, question hook and every question of every group,
    ''' then each sub-unit recursively, and finally grilles for top-level windows only.
    ''' </summary>
    Public Overridable Sub EDIString_GatherWindowQA(ByVal Window As WeltaRia.Window, _
                                                    ByVal Common As WeltaRia.MIREVELCommon, _
                                                    ByRef QAValues As EDIDictionary)

        Dim oTempItem As EDIItem
        Dim oTempQuestion As WeltaRia.Question
        Dim CVIdx As EDIDictionary = New EDIDictionary
        Dim oQuestionGroup As WeltaRia.QuestionGroup
        Dim oSubUnits As WeltaRia.SubUnitList
        Dim oSubWin As WeltaRia.AWindow
        Dim oSubUnitName As String = ""
        Dim Grille As Boolean = True
        ' For a sub-unit, its name becomes the prefix of each question item and grilles are
        ' skipped. A top-level window keeps an empty prefix and gathers grilles.
        If Window.SubUnitType <> SubUnitTypes.NotSpecified Then
            oSubUnitName = Window.SubUnitName
            Grille = False
            EDIString_AddSubUnitBeginIdentifier(Window, QAValues)
        End If
        EDIString_AddWindowPropertyBeginIdentifier(Window, QAValues)
        ' The property hook is still called for sub-units, but EDIString_GatherWindowProperties
        ' adds nothing for them.
        EDIString_GatherWindowProperties(Window, Common, QAValues)
        EDIString_AddWindowDimensionBeginIdentifier(Window, QAValues)
        EDIString_GatherDimensionQA(Window.Dimensions, WINDOW_DIMENSIONS_SECTION_NAME, QAValues)
        EDIString_AddWindowQuestionBeginIdentifier(Window, QAValues)
        For Each oQuestionGroup In Window.QuestionGroups
            For Each oTempQuestion In oQuestionGroup.Questions
                oTempItem = EDIString_BuildEDIItem(oTempQuestion, oQuestionGroup.BackendName, oSubUnitName)
                QAValues.Add(oTempItem.Key, oTempItem)
            Next
        Next

        ' Sub-unit items, including their nested sub-units, land right after the parent's question
        ' items and before the parent's grille items.
        oSubUnits = Window.SubUnits
        For Each oSubWin In oSubUnits
            EDIString_GatherWindowQA(oSubWin, Common, QAValues)
        Next

        If Grille Then EDIString_GatherGrilleQA(Window, QAValues)

    End Sub


    ''' <summary>
    ''' Adds one glass object's questions under the fixed group name "Grille Pattern Questions",
    ''' after the pattern begin hook; WindowObj is not read here.
    ''' </summary>
    Public Overridable Sub EDIString_GatherGrillePatternQA(ByVal GlassObj As WeltaRia.Glass, _
                                                           ByVal WindowObj As WeltaRia.Window, _
                                                           ByRef QAValues As EDIDictionary)

        Dim oTempItem As EDIItem
        Dim oTempQuestion As WeltaRia.Question

        EDIString_AddGrillePatternBeginIdentifier(GlassObj, QAValues)

        For Each oTempQuestion In GlassObj.Questions
            oTempItem = EDIString_BuildEDIItem(oTempQuestion, "Grille Pattern Questions")
            QAValues.Add(oTempItem.Key, oTempItem)
        Next

    End Sub


    ''' <summary>
    ''' Gathers grille data in order: grille-questions hook and grille questions, then the grille
    ''' app section if one exists, then one pattern section per glass object in Window.glass.
    ''' </summary>
    Public Overridable Sub EDIString_GatherGrilleQA(ByVal Window As WeltaRia.AWindow, _
                                                    ByRef QAValues As EDIDictionary)

        Dim oTempItem As EDIItem
        Dim oTempQuestion As WeltaRia.GrilleQuestion
        Dim oGrilleQG As WeltaRia.GrilleQuestionGroup
        Dim oGlass As WeltaRia.Glass
        Dim GlsPatterns As WeltaRia.GlassList

        oGrilleQG = Window.GrilleQuestionGroup
        EDIString_AddGrilleQuestionsBeginIdentifier(oGrilleQG, QAValues)

        For Each oTempQuestion In oGrilleQG.GrilleQuestions
            ' Grille questions use the overload that also receives the window, unlike the other
            ' question kinds.
            oTempItem = EDIString_BuildEDIItem(oTempQuestion, "Grille Questions", Window)
            QAValues.Add(oTempItem.Key, oTempItem)
        Next

        ' The grille app is optional; when it is Nothing, neither its hook nor its questions are
        ' emitted.
        If Not (Window.Grilleapp Is Nothing) Then
            EDIString_GatherGrilleAppQA(Window.Grilleapp, QAValues)
        End If

        'Process Grille Patterns
        GlsPatterns = Window.glass
        For Each oGlass In GlsPatterns
            EDIString_GatherGrillePatternQA(oGlass, Window, QAValues)
        Next

    End Sub


    ''' <summary>
    ''' Adds the grille app's questions under the fixed group name "Grille App Questions", after its
    ''' begin hook.
    ''' </summary>
    Public Overridable Sub EDIString_GatherGrilleAppQA(ByVal GrilleApp As WeltaRia.AGrilleApp, _
                                                       ByRef QAValues As EDIDictionary)
        Dim oTempItem As EDIItem
        Dim oTempQuestion As WeltaRia.Question

        EDIString_AddGrilleAppBeginIdentifier(GrilleApp, QAValues)

        For Each oTempQuestion In GrilleApp.Questions
            oTempItem = EDIString_BuildEDIItem(oTempQuestion, "Grille App Questions")
            QAValues.Add(oTempItem.Key, oTempItem)
        Next


    End Sub


    ''' <summary>
    ''' The BuildEDIItem overloads are thin factories over the EDIItem constructors. Because they
    ''' are Overridable, overriding one changes item construction for every gather method that calls
    ''' that overload.
    ''' </summary>
    Public Overridable Function EDIString_BuildEDIItem(ByVal Quest As WeltaRia.Question, _
                                                       ByVal QGName As String, _
                                                       Optional ByVal Prefix As String = "") As EDIItem

        Dim oTempItem As New EDIItem(Quest, QGName, Prefix)
        Return oTempItem

    End Function

    ''' <summary>
    ''' Grille questions also pass the window to the EDIItem constructor; the prefix defaults to
    ''' empty.
    ''' </summary>
    Public Overridable Function EDIString_BuildEDIItem(ByVal GrilleQ As WeltaRia.GrilleQuestion, _
                                                       ByVal QGName As String, _
                                                       ByVal window As WeltaRia.Window, _
                                                       Optional ByVal Prefix As String = "") As EDIItem

        Dim oTempItem As New EDIItem(GrilleQ, QGName, window, Prefix)
        Return oTempItem

    End Function

    ''' <summary>
    ''' Used by EDIString_GatherDimensionQA, where QGName carries the section name, such as the
    ''' window or windowset dimensions name.
    ''' </summary>
    Public Overridable Function EDIString_BuildEDIItem(ByVal Dimen As WeltaRia.Dimension, _
                                                       ByVal QGName As String, _
                                                       Optional ByVal Prefix As String = "") As EDIItem

        Dim oTempItem As New EDIItem(Dimen, QGName, Prefix)
        Return oTempItem

    End Function

    ''' <summary>
    ''' Used for the mull questions that belong to the selected mull option.
    ''' </summary>
    Public Overridable Function EDIString_BuildEDIItem(ByVal MullQ As WeltaRia.ExtensibleMullQuestion, _
                                                       ByVal QGName As String, _
                                                       Optional ByVal Prefix As String = "") As EDIItem

        Dim oTempItem As New EDIItem(MullQ, QGName, Prefix)
        Return oTempItem

    End Function

    ''' <summary>
    ''' Short form that reuses QName as the backend name and passes empty question display and
    ''' answer display values to the full overload.
    ''' </summary>
    Public Overridable Function EDIString_BuildEDIItem(ByVal QGName As String, _
                                                       ByVal QName As String, _
                                                       ByVal QVisibility As Boolean, _
                                                       ByVal QAnswer As String, _
                                                       Optional ByVal Prefix As String = "") As EDIItem

        Dim oTempItem As EDIItem
        oTempItem = EDIString_BuildEDIItem(QGName, QName, QName, "", QVisibility, QAnswer, "", Prefix)
        Return oTempItem

    End Function

    ''' <summary>
    ''' Full form for items that do not come from a question object, such as window properties, mull
    ''' type, value and option, and the comment/room item.
    ''' </summary>
    Public Overridable Function EDIString_BuildEDIItem(ByVal QGName As String, _
                                                       ByVal QName As String, _
                                                       ByVal QBackend As String, _
                                                       ByVal QDisplay As String, _
                                                       ByVal QVisibility As Boolean, _
                                                       ByVal QAnswer As String, _
                                                       ByVal QAnswerDisplay As String, _
                                                       Optional ByVal Prefix As String = "") As EDIItem

        Dim oTempItem As New EDIItem(QGName, QName, QBackend, QDisplay, QVisibility, QAnswer, QAnswerDisplay, Prefix)
        Return oTempItem

    End Function


#End Region

#Region " EDIString_GatherWindowSetQA Overloads "

    ''' <summary>
    ''' Walks every windowset, calling its begin hook before gathering that windowset's layout
    ''' questions and dimensions.
    ''' </summary>
    Public Overridable Sub EDIString_GatherWindowSetQA(ByVal Common As WeltaRia.MIREVELCommon, _
                                                       ByRef QAValues As EDIDictionary)
        Dim oWindowset As WeltaRia.AWindowset

        For Each oWindowset In Common.WindowSets
            EDIString_AddWindowSetBeginIdentifier(oWindowset, QAValues)
            EDIString_GatherWindowSetQA(oWindowset, QAValues)
        Next

    End Sub

    ''' <summary>
    ''' Emits the layout-question section and then the dimension section, each preceded by its own
    ''' hook.
    ''' </summary>
    Public Overridable Sub EDIString_GatherWindowSetQA(ByVal WindowSet As WeltaRia.AWindowset, _
                                         ByRef QAValues As EDIDictionary)
        Dim oTempItem As EDIItem
        Dim oTempQuestion As WeltaRia.Question

        EDIString_AddWindowSetLayoutQuestionBeginIdentifier(WindowSet, QAValues)
        For Each oTempQuestion In WindowSet.LayoutQuestions
            oTempItem = EDIString_BuildEDIItem(oTempQuestion, LAYOUT_QUESTIONS_SECTION_NAME)
            QAValues.Add(oTempItem.Key, oTempItem)
        Next

        EDIString_AddWindowSetDimensionBeginIdentifier(WindowSet, QAValues)
        EDIString_GatherDimensionQA(WindowSet.Dimensions, "WindowSet Dimensions", QAValues)

    End Sub

#End Region

#Region " EDIString_GatherDimensionQA Overloads "

    ''' <summary>
    ''' Adds one item per dimension, with QGName as the group name of every item; an empty list adds
    ''' nothing.
    ''' </summary>
    Public Overridable Sub EDIString_GatherDimensionQA(ByVal DimList As WeltaRia.DimensionList, _
                                                       ByVal QGName As String, _
                                                       ByRef QAValues As EDIDictionary)
        Dim oTempItem As EDIItem
        Dim oTempDimension As WeltaRia.Dimension

        For Each oTempDimension In DimList
            oTempItem = EDIString_BuildEDIItem(oTempDimension, QGName)
            QAValues.Add(oTempItem.Key, oTempItem)
        Next

    End Sub

#End Region

#Region " EDIString_GatherWrappingQA Overloads "

    ''' <summary>
    ''' Adds the questions of every wrapping question group. It then adds the comment/room item, but
    ''' only when CommentRoomFieldEdited is set.
    ''' </summary>
    Public Overridable Sub EDIString_GatherWrappingQA(ByVal Common As WeltaRia.MIREVELCommon, _
                                                      ByRef QAValues As EDIDictionary)

        Dim oTempItem As EDIItem
        Dim oTempQuestion As WeltaRia.Question
        Dim oQuestionGroup As WeltaRia.QuestionGroup

        EDIString_AddWrappingBeginIdentifier(Common, QAValues)

        For Each oQuestionGroup In Common.WrappingQuestionGroups
            For Each oTempQuestion In oQuestionGroup.Questions
                oTempItem = EDIString_BuildEDIItem(oTempQuestion, oQuestionGroup.BackendName)
                QAValues.Add(oTempItem.Key, oTempItem)
            Next
        Next

        If Common.CommentRoomFieldEdited Then

            ' The comment/room text is used as both the answer and the answer display.
            oTempItem = EDIString_BuildEDIItem("CommentRoom Question", _
                                               "Comment/Room", _
                                               "Comment/Room", _
                                               "Comment/Room", _
                                               True, _
                                               Common.CommentRoomField, _
                                               Common.CommentRoomField)

            QAValues.Add(oTempItem.Key, oTempItem)

        End If

    End Sub

#End Region

#Region " EDIString_GatherMullQA Overloads "

    ''' <summary>
    ''' Walks every mull, calling its begin hook before gathering that mull's items.
    ''' </summary>
    Public Overridable Sub EDIString_GatherMullQA(ByVal Common As WeltaRia.MIREVELCommon, _
                                                  ByRef QAValues As EDIDictionary)

        Dim oMull As WeltaRia.Mull
        Dim GenericQAValues As EDIDictionary = New EDIDictionary

        For Each oMull In Common.Mulls
            EDIString_AddMullBeginIdentifier(oMull, QAValues)
            EDIString_GatherMullQA(oMull, Common, QAValues)
        Next

    End Sub


    ''' <summary>
    ''' Each mull always yields a type item and a value item. An option item follows only when an
    ''' option is selected, and then one item is added per question of the selected option.
    ''' </summary>
    Public Overridable Sub EDIString_GatherMullQA(ByVal oMull As WeltaRia.Mull, _
                                                  ByVal Common As WeltaRia.MIREVELCommon, _
                                                  ByRef QAValues As EDIDictionary)

        Dim oTempQuestion As WeltaRia.ExtensibleMullQuestion
        Dim oTempItem As EDIItem

        oTempItem = EDIString_BuildEDIItem("Mull", _
                                           ITEM_DISPLAY_MULL_TYPE, _
                                           ITEM_DISPLAY_MULL_TYPE, _
                                           ITEM_DISPLAY_MULL_TYPE, _
                                           True, _
                                           oMull.MullType.ToString, _
                                           "")
        QAValues.Add(oTempItem.Key, oTempItem)

        oTempItem = EDIString_BuildEDIItem("Mull", _
                                           ITEM_DISPLAY_MULL_VALUE, _
                                           ITEM_DISPLAY_MULL_VALUE, _
                                           ITEM_DISPLAY_MULL_VALUE, _
                                           True, _
                                           "", _
                                           "")

        ' Without a current answer, the numeric value is written with "G9" in the invariant
        ' culture, so 36.5 becomes "36.5" on any machine (never "36,5"), with up to nine
        ' significant digits. With an answer, the answer's backend name is used instead.
        If oMull.CurrentAnswer Is Nothing Then
            oTempItem.AnswerValue = oMull.Value.ToString("G9", System.Globalization.CultureInfo.InvariantCulture)
        Else
            oTempItem.AnswerValue = oMull.CurrentAnswer.BackendName
        End If
        QAValues.Add(oTempItem.Key, oTempItem)

        ' No option item is added when no mull option is selected.
        If Not (oMull.SelectedMullOption Is Nothing) Then
            oTempItem = EDIString_BuildEDIItem("Mull", _
                                               ITEM_DISPLAY_MULL_OPTION, _
                                               ITEM_DISPLAY_MULL_OPTION, _
                                               ITEM_DISPLAY_MULL_OPTION, _
                                               True, _
                                               oMull.SelectedMullOption.BackendName, _
                                               "")

            QAValues.Add(oTempItem.Key, oTempItem)
        End If

        For Each oTempQuestion In oMull.QuestionsForSelectedOption
            oTempItem = EDIString_BuildEDIItem(oTempQuestion, "Mull")
            QAValues.Add(oTempItem.Key, oTempItem)
        Next

    End Sub


#End Region

#Region " EDIString_AddXXXBeginIdentifier Methods "

    ''' <summary>
    ''' The begin-identifier hooks are empty here and add nothing. They are extension points called
    ''' just before each section, where an override can add marker items to QAValues.
    ''' </summary>
    Public Overridable Sub EDIString_AddWindowSetBeginIdentifier(ByVal Windowset As WeltaRia.AWindowset, _
                                                                 ByRef QAValues As EDIDictionary)


    End Sub

    Public Overridable Sub EDIString_AddWindowSetLayoutQuestionBeginIdentifier(ByVal Windowset As WeltaRia.AWindowset, _
                                                                               ByRef QAValues As EDIDictionary)


    End Sub

    Public Overridable Sub EDIString_AddWindowSetDimensionBeginIdentifier(ByVal Windowset As WeltaRia.AWindowset, _
                                                                          ByRef QAValues As EDIDictionary)


    End Sub

    ''' <summary>
    ''' Index is the unit number computed in EDIString_GatherWindowQA, which is the position within
    ''' the parent windowset when that set's count differs from the overall window count.
    ''' </summary>
    Public Overridable Sub EDIString_AddWindowBeginIdentifier(ByVal Window As WeltaRia.AWindow, _
                                                              ByVal Index As Integer, _
                                                              ByRef QAValues As EDIDictionary)


    End Sub


    Public Overridable Sub EDIString_AddWindowQuestionBeginIdentifier(ByVal Window As WeltaRia.AWindow, _
                                                                      ByRef QAValues As EDIDictionary)

    End Sub


    Public Overridable Sub EDIString_AddWindowPropertyBeginIdentifier(ByVal Window As WeltaRia.AWindow, _
                                                                      ByRef QAValues As EDIDictionary)


    End Sub

    Public Overridable Sub EDIString_AddWindowDimensionBeginIdentifier(ByVal Window As WeltaRia.AWindow, _
                                                                       ByRef QAValues As EDIDictionary)


    End Sub

    ''' <summary>
    ''' Called only for sub-unit windows, before the window property hook.
    ''' </summary>
    Public Overridable Sub EDIString_AddSubUnitBeginIdentifier(ByVal Window As WeltaRia.AWindow, _
                                                               ByRef QAValues As EDIDictionary)


    End Sub

    Public Overridable Sub EDIString_AddGrilleAppBeginIdentifier(ByVal GrilleApp As WeltaRia.AGrilleApp, _
                                                                 ByRef QAValues As EDIDictionary)


    End Sub

    Public Overridable Sub EDIString_AddGrillePatternBeginIdentifier(ByVal Glass As WeltaRia.Glass, _
                                                                     ByRef QAValues As EDIDictionary)


    End Sub

    Public Overridable Sub EDIString_AddGrilleQuestionsBeginIdentifier(ByVal GrilleQuestionGroup As WeltaRia.GrilleQuestionGroup, _
                                                                       ByRef QAValues As EDIDictionary)

    End Sub

    Public Overridable Sub EDIString_AddWrappingBeginIdentifier(ByVal Common As WeltaRia.MIREVELCommon, _
                                                                ByRef QAValues As EDIDictionary)


    End Sub

    Public Overridable Sub EDIString_AddMullBeginIdentifier(ByVal Mull As WeltaRia.Mull, _
                                                                ByRef QAValues As EDIDictionary)


    End Sub

#End Region


#Region " Order Line Summary Info "

    ''' <summary>
    ''' Scans every window's "Remake_StdPK" group. IsRemake is set to 1 when the remake answer is
    ''' "yes" in any case (for example, "Yes" gives 1 and "No" gives 0), and the original order
    ''' number is copied. Because every window is visited, the last window that has the group
    ''' decides both values.
    ''' </summary>
    Private Sub GetRemakeAndOrigOrderNumberAnswers(ByVal sourceCommon As WeltaRia.MIREVELCommon)
        Dim oQuestionGroup As WeltaRia.QuestionGroup
        Dim oRemakeQuestion As WeltaRia.Question
        Dim oORQuestion As WeltaRia.Question

        For Each oWindow As WeltaRia.AWindow In sourceCommon.Windows
            oQuestionGroup = oWindow.QuestionGroups.Item("Remake_StdPK")
            If Not (oQuestionGroup Is Nothing) Then
                oRemakeQuestion = oQuestionGroup.Questions.Item("Remake_StdPK")
                oORQuestion = oQuestionGroup.Questions.Item("OriginalOrderNumber_StdPK")
                If Not (oRemakeQuestion Is Nothing) Then
                    sourceCommon.IsRemake = If(oRemakeQuestion.CurrentStringValue.ToLower = _
                                                    "yes", _
                                                1, 0)
                End If
                If Not (oORQuestion Is Nothing) Then
                    sourceCommon.OriginalOrderNumber = oORQuestion.CurrentStringValue
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets CommentRoomField from the room-location questions of all windows; each later match
    ''' overwrites an earlier one.
    ''' </summary>
    Private Sub GetRoomLocationAnswer(ByVal sourceCommon As WeltaRia.MIREVELCommon)
        Dim oRoomLocationQuestion As WeltaRia.Question

        For Each oWindow As WeltaRia.AWindow In sourceCommon.Windows
            For Each oQuestionGroup As QuestionGroup In oWindow.QuestionGroups
                If Not (oQuestionGroup Is Nothing) Then

                    'Look for a Custom Room Location question
                    oRoomLocationQuestion = oQuestionGroup.Questions.Item("Custom_RoomLocation_StdPK")
                    If Not (oRoomLocationQuestion Is Nothing) AndAlso oRoomLocationQuestion.Visible Then
                        sourceCommon.CommentRoomField = oRoomLocationQuestion.CurrentStringValue
                        ' This leaves only the question-group loop of the current window. The
                        ' outer loop still goes on to the next window, which can overwrite the
                        ' value.
                        Exit For
                    End If

                    'If no Custom Room Location question was found, then fall back to the standard
                    oRoomLocationQuestion = oQuestionGroup.Questions.Item("RoomLocation_StdPK")
                    If Not (oRoomLocationQuestion Is Nothing) Then
                        sourceCommon.CommentRoomField = oRoomLocationQuestion.CurrentStringValue
                    End If

                End If
            Next
        Next

    End Sub

#End Region

#Region " Fields "

    Partial Public Class Description


        Private m_bIsLineItemDescription As Boolean
        Private m_lstSections As DescriptionSectionList
        Private m_bIsFullDescription As Boolean
        Private m_lstRestrictedUnits As List(Of AWindow)
        Private m_lstRestrictedWindowsets As List(Of AWindowset)
        Private m_lstRestrictedWrappings As List(Of MIREVELWrapping)
        Private m_iLineFeedsBetweenSections As Integer
        Private m_lstOverallTable As List(Of AttributeRecord)
        Private m_lstSectionTable As List(Of AttributeRecord)
        Private m_lstItemsTable As List(Of AttributeRecord)
        Private m_lstConditionsTable As List(Of AttributeRecord)
        Private m_bShowSectionHeaders As Boolean
        Private m_bAllEndLines As Boolean
        Private m_sSectionDelimeter As String
        Private m_iLineLimit As Integer

        Public Property Name() As String
            Get
                Return m_sName
            End Get
            Set(ByVal value As String)
                m_sName = value
            End Set
        End Property

        Public ReadOnly Property IsRulesBased() As Boolean
            Get
                Return m_bIsRulesBased
            End Get
        End Property

        Public ReadOnly Property DescriptionTemplateID() As Integer
            Get
                Return m_iDescriptionTemplateID
            End Get
        End Property

        ''' <summary>
        ''' The getter reports True only when the description is rules-based and the flag is set.
        ''' The setter stores the flag unconditionally, so setting True on a non-rules-based
        ''' description still reads back False.
        ''' </summary>
        Protected Friend Property IsSwitchRuleTarget() As Boolean
            Get
                If Not IsRulesBased OrElse Not m_bIsSwitchTarget Then Return False
                Return True
            End Get
            Set(ByVal value As Boolean)
                m_bIsSwitchTarget = value
            End Set
        End Property

    End Class

#End Region

#Region " Standard Build Modifications "

#End Region

#Region " XML Supporting Structures "


#End Region

#Region " Adaptation Support Methods "


#End Region

End Class
