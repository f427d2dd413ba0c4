' Caches, for one window, the questions and current answers that bill-of-materials rules read,
' with one nested WindowInfo class per rule. Each constructor stores the AWindow, then runs
' InitOtherFields where the class has one, then each InitQuestionsN in numeric order. Every
' InitQuestions method first looks a question up by group and question name in the window's own
' QuestionGroups. When that fails it falls back to ParentWindow.FindQuestion, and finally copies
' CurrentAnswerBackendName into the matching QV string field. A question or answer that cannot be
' resolved leaves its field Nothing, and a Nothing window leaves every field at its default.
' Option Strict Off permits late binding throughout the file.
Option Strict Off
Imports System
Imports System.Data.SqlClient

Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE384 'WNAE384.Position 1._BoxElevationOptions.1

        ''' <summary>
        ''' Resolves the Unit Type question in three stages: own window, then parent window, then
        ''' answer copy. Each stage runs only when the earlier one left the question Nothing or
        ''' non-Nothing as required, so no stage throws on a missing group or question in this code.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' A Nothing window makes this a no-op, so the group, question and answer fields keep
            ' their Nothing defaults.
            If oWindow Is Nothing Then Return

            ' The group is looked up by its display name, and the result is tested for Nothing
            ' before use. An absent group therefore just skips the question lookup instead of
            ' failing.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If

            ' The parent is consulted only when the local lookup left the question Nothing. A
            ' question found in this window's own group always wins over one on the parent window.
            If Not oWindow.ParentWindow Is Nothing Then
                ' foundGroup is local and dropped after the call, so Group1_UnitType is never set
                ' from the parent lookup. It reflects only this window's own groups and can be
                ' Nothing while the question is not.
                Dim foundGroup As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    ' The question field itself is passed as the target argument. The check after
                    ' this block reads the field again, so a parent result counts only if
                    ' FindQuestion assigns it there.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", foundGroup, Q2_UnitType_UnitType)
                End If
            End If

            ' Stores the backend name of the current answer as a plain string. If no question was
            ' resolved, the string stays Nothing, and callers comparing it must allow for that.
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The shared-window WindowInfo constructor: state is filled entirely here, in a fixed
        ''' order.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' oWindow must be assigned before the Init calls, because each of them returns at once
            ' when oWindow is Nothing. Reordering these lines would leave every field empty.
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot for a rule that needs the product type, the Door Panel group's Door Glass Family
    ''' answer and the Unit Type answer. The two questions live in different groups, so each group
    ''' gets its own InitQuestions method and numbered field triple.
    ''' </summary>
    Private Class WindowInfo_WNAE374 'WNAE374.Typical Connection Condition.1
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts at eUnknown and keeps that value when oWindow is Nothing, since InitOtherFields
        ''' then returns before reading ProductType.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.eUnknown

        ''' <summary>
        ''' Group, question and answer form a triple. The group comes only from this window, the
        ''' question may come from the parent, and the answer is filled only when the question was
        ''' found.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question 'WNAE658
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String 'WNAE658

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question 'WNAE383
        Public QV4_UnitType_UnitTypeAnswer As String 'WNAE383

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' ProductType is read once. Nothing in this class reads it again, so later changes on
            ' the window are not reflected here.
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' Same guard as InitOtherFields. Each Init method checks oWindow on its own rather
            ' than relying on the constructor.
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' Example: this window has a Door Panel group that lacks Door Glass Family.
                ' Group1_DoorPanel is then non-Nothing but Q2 is Nothing, so the parent window is
                ' still searched.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                ' Copied once at construction; this class has no method that refreshes the answer
                ' string later.
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' Same lookup pattern as InitQuestions1, applied to the Unit Type group. Neither
            ' method reads fields the other sets, so swapping their order would not change the
            ' results.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", foundGroup, Q4_UnitType_UnitType)
                End If
            End If

            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' InitOtherFields runs before the question lookups, but neither lookup reads iPType.
            ' The order only keeps all Init calls after oWindow is assigned.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as WNAE374, but reads the Sidelite Panel group's Sidelite Glass Family instead of
    ''' the door glass family, together with the Unit Type answer and the product type.
    ''' </summary>
    Private Class WindowInfo_WNAE375 'WNAE375.Typical Connection Condition.2
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays eUnknown when no window is supplied.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.eUnknown

        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassFamily As Question 'WNAE655
        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String 'WNAE655

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question 'WNAE383
        Public QV4_UnitType_UnitTypeAnswer As String 'WNAE383

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group1_SidelitePanel Is Nothing Then
                Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' With ParentWindow Nothing and no local Sidelite Panel group, the group, question
                ' and answer all stay Nothing, and this code raises no exception.
                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", foundGroup, Q2_SidelitePanel_SideliteGlassFamily)
                End If
            End If

            If Not Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            ' The Unit Type lookup is duplicated verbatim in many classes here. A change to the
            ' group or question name has to be repeated in each of them.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", foundGroup, Q4_UnitType_UnitType)
                End If
            End If

            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Runs three Init steps: product type first, then the sidelite question, then the Unit
            ' Type question.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Reads two questions from the same Unit Type group, Assembly and Unit Type, in one
    ''' InitQuestions1 pass. This class has no InitOtherFields, so it captures no product type or
    ''' series ID.
    ''' </summary>
    Private Class WindowInfo_WNAE376 'WNAE376.Position 2._BoxElevationOptions.1
        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question 'WNAE382
        Public QV2_UnitType_AssemblyAnswer As String 'WNAE382
        Public Q3_UnitType_UnitType As Question 'WNAE383
        Public QV3_UnitType_UnitTypeAnswer As String 'WNAE383

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            ' Both questions depend on the same group lookup. One missing group sends both of them
            ' to the parent fallback.
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
                Q3_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' One foundGroup local serves both FindQuestion calls. Its value is never read
                ' afterwards, so reusing it does not affect either result.
                Dim foundGroup As QuestionGroup = Nothing
                ' Each question falls back on its own. Assembly may come from this window while
                ' Unit Type comes from the parent, or the reverse.
                If Q2_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", foundGroup, Q2_UnitType_Assembly)
                End If
                If Q3_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", foundGroup, Q3_UnitType_UnitType)
                End If
            End If

            ' Answers are copied separately, so one QV string can be Nothing while the other holds
            ' a backend name.
            If Not Q2_UnitType_Assembly Is Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_UnitType Is Nothing Then
                QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the window's series ID plus the Frame group's Anodized Sill Extension answer.
    ''' </summary>
    Private Class WindowInfo_WNAE378 'WNAE378.Note: _.2
        Public oWindow As AWindow
        ''' <summary>
        ''' Integer default 0 remains when oWindow is Nothing, because InitOtherFields returns
        ''' before reading SeriesID.
        ''' </summary>
        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_AnodizedSillExtension As Question 'WNAE513
        Public QV2_Frame_AnodizedSillExtensionAnswer As String 'WNAE513

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' SeriesID is captured once, at construction.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' Frame lookup falls back to the parent only when this window did not yield the
                ' question.
                If Q2_Frame_AnodizedSillExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", foundGroup, Q2_Frame_AnodizedSillExtension)
                End If
            End If

            If Not Q2_Frame_AnodizedSillExtension Is Nothing Then
                QV2_Frame_AnodizedSillExtensionAnswer = Q2_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Series ID is captured before the Frame question lookup.
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the series ID plus the Frame group's Luma Exterior Frame Extension answer.
    ''' </summary>
    Private Class WindowInfo_WNAE377 'WNAE377.Note: _.1
        Public oWindow As AWindow
        ''' <summary>
        ''' Left at 0 when there is no window.
        ''' </summary>
        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExteriorFrameExtension As Question 'WNAE898
        Public QV2_Frame_LumaExteriorFrameExtensionAnswer As String 'WNAE898

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_LumaExteriorFrameExtension = Group1_Frame.Questions("Luma Exterior Frame Extension")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' Parent fallback for the extension question when the local Frame group is absent
                ' or lacks it.
                If Q2_Frame_LumaExteriorFrameExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", foundGroup, Q2_Frame_LumaExteriorFrameExtension)
                End If
            End If

            If Not Q2_Frame_LumaExteriorFrameExtension Is Nothing Then
                QV2_Frame_LumaExteriorFrameExtensionAnswer = Q2_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Series ID, then the Frame question, both after oWindow is stored.
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Identical to WNAE377 field for field and lookup for lookup. They are separate types, so an
    ''' edit to one lookup has to be repeated in the other when both should stay aligned.
    ''' </summary>
    Private Class WindowInfo_WNAE379 'WNAE379.Note: _.3
        Public oWindow As AWindow
        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExteriorFrameExtension As Question 'WNAE898
        Public QV2_Frame_LumaExteriorFrameExtensionAnswer As String 'WNAE898

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' Same series ID capture as WNAE377.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_LumaExteriorFrameExtension = Group1_Frame.Questions("Luma Exterior Frame Extension")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' Same fallback rule: the parent window is asked only when the local result is
                ' Nothing.
                If Q2_Frame_LumaExteriorFrameExtension Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", foundGroup, Q2_Frame_LumaExteriorFrameExtension)
                End If
            End If

            If Not Q2_Frame_LumaExteriorFrameExtension Is Nothing Then
                QV2_Frame_LumaExteriorFrameExtensionAnswer = Q2_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the Unit Type group's Assembly answer alone, with no other window fields.
    ''' </summary>
    Private Class WindowInfo_WNAE370 'WNAE370.Note: Door Mullion accessory requires different Quantity
        Public oWindow As AWindow
        ''' <summary>
        ''' This flag starts True while CF_IsThisASliderDoor keeps its default False. This class
        ''' assigns neither of them after construction, so their values come from whatever code
        ''' holds the instance.
        ''' </summary>
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question 'WNAE382
        Public QV2_UnitType_AssemblyAnswer As String 'WNAE382

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            ' Only Assembly is read from the Unit Type group here, unlike WNAE376, which also
            ' reads Unit Type.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", foundGroup, Q2_UnitType_Assembly)
                End If
            End If

            ' Assembly's backend answer name, or Nothing when neither window nor parent yields the
            ' question.
            If Not Q2_UnitType_Assembly Is Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' No InitOtherFields call, because this class keeps neither product type nor series
            ' ID.
            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same members and lookups as WNAE374: product type, Door Glass Family and Unit Type.
    ''' </summary>
    Private Class WindowInfo_WNAE371 'WNAE371.Note: _.8
        Public oWindow As AWindow
        ''' <summary>
        ''' Remains eUnknown when constructed with a Nothing window.
        ''' </summary>
        Public iPType As ProductTypes = ProductTypes.eUnknown

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question 'WNAE658
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String 'WNAE658

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question 'WNAE383
        Public QV4_UnitType_UnitTypeAnswer As String 'WNAE383

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' Parent fallback for Door Glass Family, taken only on a local miss.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' Parent fallback for Unit Type, independent of whether the door glass question
                ' was found.
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", foundGroup, Q4_UnitType_UnitType)
                End If
            End If

            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Product type, then door glass, then Unit Type; all three steps need oWindow set
            ' first.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Another copy of the WNAE374 layout, holding the same three values for a different rule.
    ''' </summary>
    Private Class WindowInfo_WNAE372 'WNAE372.Note: _.8.2
        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.eUnknown

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question 'WNAE658
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String 'WNAE658

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question 'WNAE383
        Public QV4_UnitType_UnitTypeAnswer As String 'WNAE383

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' ProductType is copied once, when oWindow is not Nothing.
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' Searches the parent window only if this window's own Door Panel group gave no
                ' question.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                ' Same local-first, parent-second order as the door glass lookup.
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", foundGroup, Q4_UnitType_UnitType)
                End If
            End If

            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Same three-step construction order as WNAE371 and WNAE374.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Also mirrors WNAE374: product type, Door Glass Family and Unit Type, each resolved
    ''' local-first.
    ''' </summary>
    Private Class WindowInfo_WNAE373 'WNAE373.Note: _.8.4
        Public oWindow As AWindow
        Public iPType As ProductTypes = ProductTypes.eUnknown

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question 'WNAE658
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String 'WNAE658

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question 'WNAE383
        Public QV4_UnitType_UnitTypeAnswer As String 'WNAE383

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return

            ' Product type is read once here, and left at eUnknown when oWindow is Nothing.
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                ' The answer stays Nothing when neither this window nor its parent provides Door
                ' Glass Family.
                QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", foundGroup, Q4_UnitType_UnitType)
                End If
            End If

            If Not Q4_UnitType_UnitType Is Nothing Then
                ' The Unit Type answer is cached the same way as in the other classes.
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' InitOtherFields, InitQuestions1 and InitQuestions2 run in that order, after oWindow
            ' is stored.
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Reads Sidelite Glass Quantity and Sidelite Glass Family from the Sidelite Panel group and
    ''' Unit Type from its own group, with no InitOtherFields step.
    ''' </summary>
    Private Class WindowInfo_WNAE279 'WNAE279.Note: Yes if qty > 1
        Public oWindow As AWindow

        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassQuantity As Question 'WNAE659
        ''' <summary>
        ''' The quantity answer is kept as a backend-name string, not a number. Any numeric
        ''' comparison must convert it and handle Nothing first.
        ''' </summary>
        Public QV2_SidelitePanel_SideliteGlassQuantityAnswer As String 'WNAE659
        Public Q3_SidelitePanel_SideliteGlassFamily As Question 'WNAE655
        Public QV3_SidelitePanel_SideliteGlassFamilyAnswer As String 'WNAE655

        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question 'WNAE383
        Public QV5_UnitType_UnitTypeAnswer As String 'WNAE383

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group1_SidelitePanel Is Nothing Then
                ' Both sidelite questions come from one group lookup. A missing Sidelite Panel
                ' group sends both of them to the parent.
                Q2_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")
                Q3_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' One foundGroup local is shared by both FindQuestion calls, and its value is
                ' never read afterwards.
                Dim foundGroup As QuestionGroup = Nothing
                If Q2_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", foundGroup, Q2_SidelitePanel_SideliteGlassQuantity)
                End If
                If Q3_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", foundGroup, Q3_SidelitePanel_SideliteGlassFamily)
                End If
            End If

            ' Quantity and family answers are copied independently. Either may be Nothing while
            ' the other is set.
            If Not Q2_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                QV2_SidelitePanel_SideliteGlassQuantityAnswer = Q2_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName
            End If
            If Not Q3_SidelitePanel_SideliteGlassFamily Is Nothing Then
                QV3_SidelitePanel_SideliteGlassFamilyAnswer = Q3_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Return

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group4_UnitType Is Nothing Then
                ' The Unit Type lookup is kept separate from the sidelite lookups so each group's
                ' absence is handled on its own.
                Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")
            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim foundGroup As QuestionGroup = Nothing
                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", foundGroup, Q5_UnitType_UnitType)
                End If
            End If

            If Not Q5_UnitType_UnitType Is Nothing Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' No InitOtherFields here, so neither product type nor series ID is captured.
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE278 'WNAE278.Note: Prompted if sideliteglass family is not blank and sidelite quantity is >0
        ''' <summary>
        ''' Window whose questions the field triples below refer to.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' Field triples mirroring WNAE279: Sidelite Glass Quantity and Family from the Sidelite
        ''' Panel group.
        ''' </summary>
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SideliteGlassQuantity As Question 'WNAE659
        ''' <summary>
        ''' Quantity is held as a backend answer name, so it is a string and is Nothing when the
        ''' question was not resolved.
        ''' </summary>
        Public QV2_SidelitePanel_SideliteGlassQuantityAnswer As String 'WNAE659
        Public Q3_SidelitePanel_SideliteGlassFamily As Question 'WNAE655
        Public QV3_SidelitePanel_SideliteGlassFamilyAnswer As String 'WNAE655

        ''' <summary>
        ''' Unit Type group and question, with its answer string following the same
        ''' Nothing-when-unresolved rule.
        ''' </summary>
        Public Group4_UnitType As QuestionGroup
        Public Q5_UnitType_UnitType As Question 'WNAE383
        Public QV5_UnitType_UnitTypeAnswer As String 'WNAE383
    End Class
End Class
