' Nested helper classes that each take one AWindow and, in their constructor, pull a fixed set of
' its data into public fields: a base product type or a series ID, some question groups and
' questions looked up by display name, and each question's current answer backend name as a
' string. Every question is looked for first in the window's own QuestionGroups. Only if it is
' still missing and a parent window exists is it searched through ParentWindow.FindQuestion with
' the same group and question names. The constructor must store oWindow before calling the Init
' methods, since each of them returns at once when oWindow is Nothing and leaves every field at
' its default. The values are read once at construction and nothing in these classes reads them
' again, so an instance reflects the answers as they stood when it was built.
Option Explicit On
Option Strict On
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE12
        ''' <summary>
        ''' Starts as the enum value for zero so that a Nothing window still leaves a defined
        ''' product type; only InitOtherFields replaces it.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        ''' <summary>
        ''' Reads the window's BaseProductType into iBasePType; with no window the zero default
        ''' above stays in place.
        ''' </summary>
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' Resolves the three Unit Type questions in two stages, the window's own group first and
        ''' the parent window second, then reads the current answer backend name of each question
        ''' that was found. A question absent from both leaves its field and its answer string
        ''' Nothing, so callers must be ready for either to be Nothing.
        ''' </summary>
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Lookup by group display name; the If below treats a Nothing result as the group
            ' being absent, and then all three questions go straight to the parent fallback.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
                Q3_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                Q4_UnitType_CommodityDoor = Group1_UnitType.Questions.Item("Commodity Door")
            End If
            ' The fallback is per question: only those still Nothing after the local lookup are
            ' searched on the parent. For example, if the window's Unit Type group holds Unit Type
            ' but not Commodity Door, Q3 comes from the window and only Q4 is looked up on the
            ' parent. Group1_UnitType is never set from the parent, so it can be Nothing while the
            ' questions are filled.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Holder passed to each FindQuestion call below; the same variable is reused
                ' across those calls and its value is not kept in any field.
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                ' The question field itself is passed so the parent search can fill it; if it
                ' stays Nothing, the matching answer line below is skipped.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", QG_UnitType_TEMP, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q3_UnitType_UnitType)
                If Q4_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", QG_UnitType_TEMP, Q4_UnitType_CommodityDoor)
            End If
            ' Answers are read only after both lookup stages, so a question found on the parent
            ' gives its answer just like one found locally.
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_UnitType IsNot Nothing Then QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            If Q4_UnitType_CommodityDoor IsNot Nothing Then QV4_UnitType_CommodityDoorAnswer = Q4_UnitType_CommodityDoor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Order matters: oWindow must be set before the Init calls, because each one checks it and
        ''' would otherwise exit with defaults. InitOtherFields and InitQuestions1 write disjoint
        ''' fields, so swapping them does not change the result.
        ''' </summary>
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Same two-stage lookup as the class above, limited to Mulling Construction Method and Unit
    ''' Type in the Unit Type group, plus the base product type.
    ''' </summary>
    Private Class WindowInfo_WNAE13
        ''' <summary>
        ''' The window every lookup reads from; when it is Nothing, every other field keeps its
        ''' default.
        ''' </summary>
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        ''' <summary>
        ''' Nothing when the question was found neither on the window nor on its parent.
        ''' </summary>
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' Checks oWindow on its own rather than relying on the caller, so an instance built with
        ''' Nothing ends with default fields instead of failing.
        ''' </summary>
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' If this yields Nothing, neither question is taken locally and both depend on the
            ' parent lookup below.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
                Q3_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            ' Only questions still missing after the local group lookup are searched on the
            ' parent, one FindQuestion call each.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", QG_UnitType_TEMP, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q3_UnitType_UnitType)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_UnitType IsNot Nothing Then QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Covers two groups, Unit Type and Frame, each resolved by its own Init method with the same
    ''' local-then-parent rule. The numbers in the field names follow no group order: Q4 belongs to
    ''' Frame, while Q2 and Q5 belong to Unit Type.
    ''' </summary>
    Private Class WindowInfo_WNAE14
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        ''' <summary>
        ''' Holds the Unit Type question of the Unit Type group, found locally or on the parent
        ''' window.
        ''' </summary>
        Public Q5_UnitType_UnitType As Question
        Public QV5_UnitType_UnitTypeAnswer As String
        ''' <summary>
        ''' Set only from the window's own groups; it stays Nothing when the Frame group exists only
        ''' on the parent, even if Q4_Frame_SillType is found there.
        ''' </summary>
        Public Group3_Frame As QuestionGroup
        Public Q4_Frame_SillType As Question
        Public QV4_Frame_SillTypeAnswer As String
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iBasePType = oWindow.BaseProductType
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Same Unit Type group lookup as in the classes above; a missing group sends both
            ' questions to the parent fallback.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
                Q5_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", QG_UnitType_TEMP, Q2_UnitType_MullingConstructionMethod)
                If Q5_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q5_UnitType_UnitType)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Frame counterpart of InitQuestions1: looks up Sill Type in the window's Frame group,
        ''' falls back to the parent if it is missing, then stores its current answer backend name.
        ''' </summary>
        <JitInPKCachingAttribute> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_SillType = Group3_Frame.Questions.Item("Sill Type")
            End If
            ' Uses its own temporary group variable, so this lookup shares no state with the Unit
            ' Type lookups in InitQuestions1.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_Frame_TEMP As QuestionGroup = Nothing
                If Q4_Frame_SillType Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", QG_Frame_TEMP, Q4_Frame_SillType)
            End If
            ' Left Nothing when Sill Type was found in neither place; the Unit Type answers are
            ' unaffected by that outcome.
            If Q4_Frame_SillType IsNot Nothing Then QV4_Frame_SillTypeAnswer = Q4_Frame_SillType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The two question Init methods touch separate fields and read only oWindow, so either
        ''' order gives the same result; setting oWindow first is the only ordering rule.
        ''' </summary>
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Identical in fields and lookups to WindowInfo_WNAE13 and WindowInfo_WNAE16; a change to one
    ''' of them does not carry over to the others.
    ''' </summary>
    Private Class WindowInfo_WNAE15
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iBasePType = oWindow.BaseProductType
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' If the window has no Unit Type group at all, Group1_UnitType stays Nothing, both
            ' question fields stay Nothing here, and both are then sought on the parent. With no
            ' parent either, the two answer strings remain Nothing.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
                Q3_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", QG_UnitType_TEMP, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q3_UnitType_UnitType)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_UnitType IsNot Nothing Then QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Stores the window, then reads the base product type, then the Unit Type answers.
        ''' </summary>
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Same fields and lookups as WindowInfo_WNAE15.
    ''' </summary>
    Private Class WindowInfo_WNAE16
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iBasePType = oWindow.BaseProductType
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Local group first; whichever of the two questions is still missing afterwards is
            ' looked up on the parent.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
                Q3_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", QG_UnitType_TEMP, Q2_UnitType_MullingConstructionMethod)
                If Q3_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q3_UnitType_UnitType)
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            If Q3_UnitType_UnitType IsNot Nothing Then QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds no product type or series value, only questions: Panel Needed from the Door Panel
    ''' group, and Unit Type and Commodity Door from the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNAE17
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_PanelNeeded As Question
        Public QV2_DoorPanel_PanelNeededAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        Public Q5_UnitType_CommodityDoor As Question
        Public QV5_UnitType_CommodityDoorAnswer As String
        ''' <summary>
        ''' Resolves Panel Needed in the Door Panel group with the local-then-parent rule and keeps
        ''' its answer backend name.
        ''' </summary>
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_PanelNeeded = Group1_DoorPanel.Questions.Item("Panel Needed")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_DoorPanel_TEMP As QuestionGroup = Nothing
                If Q2_DoorPanel_PanelNeeded Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Panel Needed", QG_DoorPanel_TEMP, Q2_DoorPanel_PanelNeeded)
            End If
            ' Answer is read only when the question was found; otherwise
            ' QV2_DoorPanel_PanelNeededAnswer stays Nothing.
            If Q2_DoorPanel_PanelNeeded IsNot Nothing Then QV2_DoorPanel_PanelNeededAnswer = Q2_DoorPanel_PanelNeeded.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' The Unit Type group here is Group3 and is resolved apart from the Door Panel group,
            ' so a missing Door Panel group does not affect it.
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")
                Q5_UnitType_CommodityDoor = Group3_UnitType.Questions.Item("Commodity Door")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                ' Each of the two Unit Type questions is searched on the parent only if its own
                ' local lookup failed.
                If Q4_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q4_UnitType_UnitType)
                If Q5_UnitType_CommodityDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", QG_UnitType_TEMP, Q5_UnitType_CommodityDoor)
            End If
            If Q4_UnitType_UnitType IsNot Nothing Then QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            If Q5_UnitType_CommodityDoor IsNot Nothing Then QV5_UnitType_CommodityDoorAnswer = Q5_UnitType_CommodityDoor.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' This class has no InitOtherFields, so the constructor only sets the window and runs the
        ''' two question lookups.
        ''' </summary>
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Keeps the window's series ID together with the answer to the Unit Type question.
    ''' </summary>
    Private Class WindowInfo_WNAE385
        Public oWindow As AWindow
        ''' <summary>
        ''' Integer field, so it stays 0 when oWindow is Nothing; a caller cannot tell that case
        ''' from a window whose SeriesID is 0.
        ''' </summary>
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Read once here; later changes to the window's series ID are not reflected in this
            ' field.
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Single-question lookup: Unit Type in the Unit Type group, with the parent as
            ' fallback.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q2_UnitType_UnitType)
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Series ID plus the Luma Exterior Frame Extension question from the Frame group.
    ''' </summary>
    Private Class WindowInfo_WNAE380
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExteriorFrameExtension As Question
        Public QV2_Frame_LumaExteriorFrameExtensionAnswer As String
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' A missing local Frame group leaves Group1_Frame Nothing and sends the question to
            ' the parent lookup.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_LumaExteriorFrameExtension = Group1_Frame.Questions.Item("Luma Exterior Frame Extension")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_Frame_TEMP As QuestionGroup = Nothing
                If Q2_Frame_LumaExteriorFrameExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", QG_Frame_TEMP, Q2_Frame_LumaExteriorFrameExtension)
            End If
            ' Stays Nothing when the question exists in neither the window nor its parent.
            If Q2_Frame_LumaExteriorFrameExtension IsNot Nothing Then QV2_Frame_LumaExteriorFrameExtensionAnswer = Q2_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' No product type or series field; collects Assembly and Unit Type from the Unit Type group,
    ''' and Screen Option and Screen Installation from the Screen group.
    ''' </summary>
    Private Class WindowInfo_WNAE381
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String
        Public Q6_UnitType_UnitType As Question
        Public QV6_UnitType_UnitTypeAnswer As String
        Public Group3_Screen As QuestionGroup
        Public Q4_Screen_ScreenOption As Question
        Public QV4_Screen_ScreenOptionAnswer As String
        Public Q5_Screen_ScreenInstallation As Question
        Public QV5_Screen_ScreenInstallationAnswer As String
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Assembly and Unit Type come from one group lookup; if the group is missing, both
            ' fall through to the parent.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions.Item("Assembly")
                Q6_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", QG_UnitType_TEMP, Q2_UnitType_Assembly)
                If Q6_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q6_UnitType_UnitType)
            End If
            If Q2_UnitType_Assembly IsNot Nothing Then QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            If Q6_UnitType_UnitType IsNot Nothing Then QV6_UnitType_UnitTypeAnswer = Q6_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Both Screen questions are taken from the same local group; either one can still be
        ''' missing and is then looked up on the parent by itself.
        ''' </summary>
        <JitInPKCachingAttribute> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_Screen = oWindow.QuestionGroups.Item("Screen")
            If Group3_Screen IsNot Nothing Then
                Q4_Screen_ScreenOption = Group3_Screen.Questions.Item("Screen Option")
                Q5_Screen_ScreenInstallation = Group3_Screen.Questions.Item("Screen Installation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_Screen_TEMP As QuestionGroup = Nothing
                If Q4_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", QG_Screen_TEMP, Q4_Screen_ScreenOption)
                If Q5_Screen_ScreenInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Installation", QG_Screen_TEMP, Q5_Screen_ScreenInstallation)
            End If
            If Q4_Screen_ScreenOption IsNot Nothing Then QV4_Screen_ScreenOptionAnswer = Q4_Screen_ScreenOption.CurrentAnswerBackendName
            If Q5_Screen_ScreenInstallation IsNot Nothing Then QV5_Screen_ScreenInstallationAnswer = Q5_Screen_ScreenInstallation.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Sets the window first, then resolves the Unit Type questions and the Screen questions;
        ''' the two lookups write separate fields.
        ''' </summary>
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Like WindowInfo_WNAE381 but without the Unit Type question, so the Unit Type group yields
    ''' only Assembly.
    ''' </summary>
    Private Class WindowInfo_WNAE382
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String
        Public Group3_Screen As QuestionGroup
        Public Q4_Screen_ScreenOption As Question
        Public QV4_Screen_ScreenOptionAnswer As String
        Public Q5_Screen_ScreenInstallation As Question
        Public QV5_Screen_ScreenInstallationAnswer As String
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions.Item("Assembly")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", QG_UnitType_TEMP, Q2_UnitType_Assembly)
            End If
            If Q2_UnitType_Assembly IsNot Nothing Then QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' Same Screen lookup as in WindowInfo_WNAE381, with its own temporary group variable
            ' for the parent search.
            Group3_Screen = oWindow.QuestionGroups.Item("Screen")
            If Group3_Screen IsNot Nothing Then
                Q4_Screen_ScreenOption = Group3_Screen.Questions.Item("Screen Option")
                Q5_Screen_ScreenInstallation = Group3_Screen.Questions.Item("Screen Installation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_Screen_TEMP As QuestionGroup = Nothing
                If Q4_Screen_ScreenOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", QG_Screen_TEMP, Q4_Screen_ScreenOption)
                If Q5_Screen_ScreenInstallation Is Nothing Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Installation", QG_Screen_TEMP, Q5_Screen_ScreenInstallation)
            End If
            If Q4_Screen_ScreenOption IsNot Nothing Then QV4_Screen_ScreenOptionAnswer = Q4_Screen_ScreenOption.CurrentAnswerBackendName
            If Q5_Screen_ScreenInstallation IsNot Nothing Then QV5_Screen_ScreenInstallationAnswer = Q5_Screen_ScreenInstallation.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Same series ID and Unit Type lookup as WindowInfo_WNAE385 and WindowInfo_WNAE383.
    ''' </summary>
    Private Class WindowInfo_WNAE386
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Unit Type question taken locally when the group has it, otherwise from the parent
            ' below.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q2_UnitType_UnitType)
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Same fields and lookups as WindowInfo_WNAE385 and WindowInfo_WNAE386.
    ''' </summary>
    Private Class WindowInfo_WNAE383
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCachingAttribute> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Group lookup by display name; a Nothing result leaves the question to the parent
            ' search.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG_UnitType_TEMP As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG_UnitType_TEMP, Q2_UnitType_UnitType)
            End If
            If Q2_UnitType_UnitType IsNot Nothing Then QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
        End Sub
        <JitInPKCachingAttribute> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAE384
        ''' <summary>
        ''' The window InitOtherFields reads from; when it is Nothing, iSeriesID keeps its default
        ''' of 0.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        ''' <summary>
        ''' Reads the window's SeriesID into iSeriesID; with no window, the field stays 0.
        ''' </summary>
        <JitInPKCachingAttribute> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class
End Class
