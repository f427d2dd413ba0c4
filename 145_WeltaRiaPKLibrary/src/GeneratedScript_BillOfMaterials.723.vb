' Builds one snapshot object per configurator window for bill-of-materials work, with each nested
' WindowInfo class holding the questions and current answers it reads from a WeltaRia.AWindow.
' Each constructor stores the window and then runs its init methods in a fixed order.
' InitOtherFields copies scalar window properties such as SeriesID. Each InitQuestions method
' looks up one or more question groups by display name, takes named questions from them, asks the
' parent window's FindQuestion for any question still missing, and then copies each found
' question's CurrentAnswerBackendName into a string field. Everything is exposed as public fields
' and read only during construction, so later changes to the window appear only in a newly built
' instance.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV847
        ''' <summary>
        ''' Set to True by the field initializer before the constructor body runs, so every new
        ''' instance starts with this flag True.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        ''' <summary>
        ''' Set to True by its initializer in the same way as the flag above, independently of it.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True

        ''' <summary>
        ''' Fills the Color / Finish questions in three passes: the window's own group, then the
        ''' parent window for whatever is still missing, then answer capture. A question found in
        ''' the first pass is never replaced by the parent's copy.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            ' With no window, this pass assigns nothing, so its question and answer fields keep
            ' whatever value they already had and the constructor still runs to the end.
            If oWindow Is Nothing Then
                Return
            End If

            ' The group result is tested before use, so a window without this group goes straight
            ' to the parent fallback with all four questions still unset.
            Group5_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group5_ColorFinish IsNot Nothing Then
                Q6_ColorFinish_PaintMortiseHandle = Group5_ColorFinish.Questions("Paint Mortise Handle")
                Q7_ColorFinish_Paint = Group5_ColorFinish.Questions("Paint")
                Q8_ColorFinish_ExteriorColor = Group5_ColorFinish.Questions("Exterior Color")
                Q9_ColorFinish_PaintColor = Group5_ColorFinish.Questions("Paint Color")
            End If

            ' The fallback is decided per question, not per group. Example: if this window's Color
            ' / Finish group has Paint but not Paint Color, only the Paint Color line below calls
            ' FindQuestion.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Receives the group argument of each FindQuestion call. It is reused for every
                ' call in this block, and only the question argument matters afterwards.
                Dim dummyGroup As QuestionGroup = Nothing
                ' The group and question are named by the same strings as the direct lookup, and
                ' the field itself is passed, so a successful search writes straight into it. If
                ' the field is still Nothing afterwards, its answer step below is skipped.
                If Q6_ColorFinish_PaintMortiseHandle Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", dummyGroup, Q6_ColorFinish_PaintMortiseHandle)
                If Q7_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", dummyGroup, Q7_ColorFinish_Paint)
                If Q8_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", dummyGroup, Q8_ColorFinish_ExteriorColor)
                If Q9_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", dummyGroup, Q9_ColorFinish_PaintColor)
            End If

            ' Each found question contributes its CurrentAnswerBackendName as a value read now. A
            ' question found on neither window leaves its answer field unassigned, so readers must
            ' expect Nothing.
            If Q6_ColorFinish_PaintMortiseHandle IsNot Nothing Then
                QV6_ColorFinish_PaintMortiseHandleAnswer = Q6_ColorFinish_PaintMortiseHandle.CurrentAnswerBackendName
            End If
            If Q7_ColorFinish_Paint IsNot Nothing Then
                QV7_ColorFinish_PaintAnswer = Q7_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q8_ColorFinish_ExteriorColor IsNot Nothing Then
                QV8_ColorFinish_ExteriorColorAnswer = Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q9_ColorFinish_PaintColor IsNot Nothing Then
                QV9_ColorFinish_PaintColorAnswer = Q9_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window before any init method runs, because each of them reads Me.oWindow and
        ''' returns early when it is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Me. is needed because the parameter has the same name as the field. Without it the
            ' parameter would be assigned to itself and the field would stay Nothing.
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one window's Color / Finish, Hardware and Frame answers plus its series ID, all
    ''' filled once by the constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIV858
        ''' <summary>
        ''' Kept after construction. When it is Nothing, every other field of the instance stays at
        ''' its default.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Copied from the window. It stays 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Assigned only from the window's own group collection. The parent fallback never sets it,
        ''' so it can be Nothing even though the questions below were found on the parent.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_PaintMortiseHandle As Question
        ''' <summary>
        ''' Backend name of the answer current at construction, or Nothing when the question was
        ''' found on neither window. The other QV fields follow the same rule.
        ''' </summary>
        Public QV2_ColorFinish_PaintMortiseHandleAnswer As String
        Public Q6_ColorFinish_Paint As Question
        Public QV6_ColorFinish_PaintAnswer As String
        Public Q10_ColorFinish_ExteriorColor As Question
        Public QV10_ColorFinish_ExteriorColorAnswer As String
        Public Q11_ColorFinish_PaintColor As Question
        Public QV11_ColorFinish_PaintColorAnswer As String

        ''' <summary>
        ''' Like the Color / Finish group field, this is Nothing whenever this window has no
        ''' Hardware group, whatever the parent holds.
        ''' </summary>
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_LockColor As Question
        Public QV4_Hardware_LockColorAnswer As String
        Public Q5_Hardware_LockType As Question
        Public QV5_Hardware_LockTypeAnswer As String
        Public Q7_Hardware_LumaExteriorHandleColor As Question
        Public QV7_Hardware_LumaExteriorHandleColorAnswer As String

        ''' <summary>
        ''' Only one question is read from this group, Complete Door.
        ''' </summary>
        Public Group8_Frame As QuestionGroup
        Public Q9_Frame_CompleteDoor As Question
        Public QV9_Frame_CompleteDoorAnswer As String

        ''' <summary>
        ''' Copies the series ID out of the window so that readers of this object need not query the
        ''' window again. It has the same Nothing guard as the question passes.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Handles the four Color / Finish questions. Example: for a child window with no Color /
        ''' Finish group, Group1_ColorFinish stays Nothing and all four lines of the fallback block
        ''' run. Each QV field is then set only for the questions that FindQuestion supplied.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' The Questions lookups run only when this returns a group. Otherwise the fallback
            ' block below is the only way these fields get set.
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_PaintMortiseHandle = Group1_ColorFinish.Questions("Paint Mortise Handle")
                Q6_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q10_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
                Q11_ColorFinish_PaintColor = Group1_ColorFinish.Questions("Paint Color")
            End If

            ' Without a parent, any question missing from the window's own group simply stays
            ' Nothing. No error is raised here.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_ColorFinish_PaintMortiseHandle Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", dummyGroup, Q2_ColorFinish_PaintMortiseHandle)
                If Q6_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", dummyGroup, Q6_ColorFinish_Paint)
                If Q10_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", dummyGroup, Q10_ColorFinish_ExteriorColor)
                If Q11_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", dummyGroup, Q11_ColorFinish_PaintColor)
            End If

            ' Capture runs after both lookup stages, so it sees a question whether it came from
            ' the window or from the parent.
            If Q2_ColorFinish_PaintMortiseHandle IsNot Nothing Then
                QV2_ColorFinish_PaintMortiseHandleAnswer = Q2_ColorFinish_PaintMortiseHandle.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_Paint IsNot Nothing Then
                QV6_ColorFinish_PaintAnswer = Q6_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q10_ColorFinish_ExteriorColor IsNot Nothing Then
                QV10_ColorFinish_ExteriorColorAnswer = Q10_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q11_ColorFinish_PaintColor IsNot Nothing Then
                QV11_ColorFinish_PaintColorAnswer = Q11_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Handles the Hardware questions: Lock Color, Lock Type and Luma Exterior Handle Color. It
        ''' writes no field that the Color / Finish or Frame passes use, so the order of these
        ''' passes does not change their results.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Group3_Hardware = oWindow.QuestionGroups("Hardware")
            If Group3_Hardware IsNot Nothing Then
                Q4_Hardware_LockColor = Group3_Hardware.Questions("Lock Color")
                Q5_Hardware_LockType = Group3_Hardware.Questions("Lock Type")
                Q7_Hardware_LumaExteriorHandleColor = Group3_Hardware.Questions("Luma Exterior Handle Color")
            End If

            ' Same per-question fallback as the Color / Finish pass, with Hardware as the group
            ' name given to FindQuestion.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q4_Hardware_LockColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", dummyGroup, Q4_Hardware_LockColor)
                If Q5_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", dummyGroup, Q5_Hardware_LockType)
                If Q7_Hardware_LumaExteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Luma Exterior Handle Color", dummyGroup, Q7_Hardware_LumaExteriorHandleColor)
            End If

            ' Each answer is guarded separately, so one missing question does not stop the others
            ' from being captured.
            If Q4_Hardware_LockColor IsNot Nothing Then
                QV4_Hardware_LockColorAnswer = Q4_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If Q5_Hardware_LockType IsNot Nothing Then
                QV5_Hardware_LockTypeAnswer = Q5_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Q7_Hardware_LumaExteriorHandleColor IsNot Nothing Then
                QV7_Hardware_LumaExteriorHandleColorAnswer = Q7_Hardware_LumaExteriorHandleColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Frame pass with a single question. The three stages are the same as in the larger
        ''' passes.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If

            Group8_Frame = oWindow.QuestionGroups("Frame")
            If Group8_Frame IsNot Nothing Then
                Q9_Frame_CompleteDoor = Group8_Frame.Questions("Complete Door")
            End If

            ' The parent is searched only when Complete Door was not found locally.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q9_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", dummyGroup, Q9_Frame_CompleteDoor)
            End If

            If Q9_Frame_CompleteDoor IsNot Nothing Then
                QV9_Frame_CompleteDoorAnswer = Q9_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored first, InitOtherFields then copies the series ID, and the three
        ''' question passes follow. Each pass writes only its own fields, so their relative order
        ''' does not affect the result.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot over four groups: Hardware, Frame, Color / Finish and Base Color. Its constructor
    ''' runs four question passes after InitOtherFields.
    ''' </summary>
    Private Class WindowInfo_WNAIV855
        ''' <summary>
        ''' When this is Nothing, every pass returns at once and all fields stay at their defaults.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        ''' <summary>
        ''' Hardware here has Luma Exterior Handle Color looked up second, between Lock Color and
        ''' Lock Type. The lookups are by name, so this order only affects which lookup runs first.
        ''' </summary>
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockColor As Question
        Public QV2_Hardware_LockColorAnswer As String
        Public Q3_Hardware_LumaExteriorHandleColor As Question
        Public QV3_Hardware_LumaExteriorHandleColorAnswer As String
        Public Q4_Hardware_LockType As Question
        Public QV4_Hardware_LockTypeAnswer As String

        ''' <summary>
        ''' Set only from the window itself, and left Nothing when the window lacks a Frame group.
        ''' </summary>
        Public Group5_Frame As QuestionGroup
        Public Q6_Frame_CompleteDoor As Question
        Public QV6_Frame_CompleteDoorAnswer As String

        ''' <summary>
        ''' In this class the Color / Finish group supplies Exterior Panels Interior Handle Color
        ''' alongside Paint, Exterior Color and Paint Color.
        ''' </summary>
        Public Group7_ColorFinish As QuestionGroup
        Public Q8_ColorFinish_ExteriorPanelsInteriorHandleColor As Question
        Public QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer As String
        Public Q9_ColorFinish_Paint As Question
        Public QV9_ColorFinish_PaintAnswer As String
        Public Q10_ColorFinish_ExteriorColor As Question
        Public QV10_ColorFinish_ExteriorColorAnswer As String
        Public Q11_ColorFinish_PaintColor As Question
        Public QV11_ColorFinish_PaintColorAnswer As String

        ''' <summary>
        ''' Base Color group, read by the fourth pass only.
        ''' </summary>
        Public Group12_BaseColor As QuestionGroup
        Public Q13_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV13_BaseColor_ExteriorAluminumBaseColorAnswer As String

        ''' <summary>
        ''' Same guard-then-copy as the other classes. The series ID is 0 if the window is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Hardware pass. A question found in the window's own group is never looked up on the
        ''' parent.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
                Q3_Hardware_LumaExteriorHandleColor = Group1_Hardware.Questions("Luma Exterior Handle Color")
                Q4_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If

            ' Only questions still Nothing after the group lookup reach FindQuestion on the
            ' parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_Hardware_LockColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", dummyGroup, Q2_Hardware_LockColor)
                If Q3_Hardware_LumaExteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Luma Exterior Handle Color", dummyGroup, Q3_Hardware_LumaExteriorHandleColor)
                If Q4_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", dummyGroup, Q4_Hardware_LockType)
            End If

            ' Answers are read after the fallback, so parent-supplied questions are captured too.
            If Q2_Hardware_LockColor IsNot Nothing Then
                QV2_Hardware_LockColorAnswer = Q2_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If Q3_Hardware_LumaExteriorHandleColor IsNot Nothing Then
                QV3_Hardware_LumaExteriorHandleColorAnswer = Q3_Hardware_LumaExteriorHandleColor.CurrentAnswerBackendName
            End If
            If Q4_Hardware_LockType IsNot Nothing Then
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Frame pass for Complete Door alone.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Group5_Frame = oWindow.QuestionGroups("Frame")
            If Group5_Frame IsNot Nothing Then
                Q6_Frame_CompleteDoor = Group5_Frame.Questions("Complete Door")
            End If

            ' With no parent window, Complete Door is taken from this window's own Frame group or
            ' not at all.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q6_Frame_CompleteDoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", dummyGroup, Q6_Frame_CompleteDoor)
            End If

            If Q6_Frame_CompleteDoor IsNot Nothing Then
                QV6_Frame_CompleteDoorAnswer = Q6_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Color / Finish pass over four questions. Each question is looked up and captured
        ''' independently of the others.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If

            Group7_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group7_ColorFinish IsNot Nothing Then
                Q8_ColorFinish_ExteriorPanelsInteriorHandleColor = Group7_ColorFinish.Questions("Exterior Panels Interior Handle Color")
                Q9_ColorFinish_Paint = Group7_ColorFinish.Questions("Paint")
                Q10_ColorFinish_ExteriorColor = Group7_ColorFinish.Questions("Exterior Color")
                Q11_ColorFinish_PaintColor = Group7_ColorFinish.Questions("Paint Color")
            End If

            ' Example: if the group exists but lacks Exterior Panels Interior Handle Color, only
            ' that one question is requested from the parent. The other three keep their local
            ' values.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q8_ColorFinish_ExteriorPanelsInteriorHandleColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Panels Interior Handle Color", dummyGroup, Q8_ColorFinish_ExteriorPanelsInteriorHandleColor)
                If Q9_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", dummyGroup, Q9_ColorFinish_Paint)
                If Q10_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", dummyGroup, Q10_ColorFinish_ExteriorColor)
                If Q11_ColorFinish_PaintColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", dummyGroup, Q11_ColorFinish_PaintColor)
            End If

            ' An answer field is assigned only for a question found in one of the two places.
            ' Otherwise it stays Nothing.
            If Q8_ColorFinish_ExteriorPanelsInteriorHandleColor IsNot Nothing Then
                QV8_ColorFinish_ExteriorPanelsInteriorHandleColorAnswer = Q8_ColorFinish_ExteriorPanelsInteriorHandleColor.CurrentAnswerBackendName
            End If
            If Q9_ColorFinish_Paint IsNot Nothing Then
                QV9_ColorFinish_PaintAnswer = Q9_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q10_ColorFinish_ExteriorColor IsNot Nothing Then
                QV10_ColorFinish_ExteriorColorAnswer = Q10_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Q11_ColorFinish_PaintColor IsNot Nothing Then
                QV11_ColorFinish_PaintColorAnswer = Q11_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Base Color pass, reading Exterior Aluminum Base Color from the window or, failing that,
        ''' from the parent.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then
                Return
            End If

            Group12_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group12_BaseColor IsNot Nothing Then
                Q13_BaseColor_ExteriorAluminumBaseColor = Group12_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            ' The fallback uses the same group and question strings as the direct lookup above, so
            ' renaming one without the other changes which window supplies the answer.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q13_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", dummyGroup, Q13_BaseColor_ExteriorAluminumBaseColor)
            End If

            If Q13_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV13_BaseColor_ExteriorAluminumBaseColorAnswer = Q13_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, copies the series ID, then runs all four question passes. Each pass
        ''' touches only its own fields.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of a window's series ID, base product type and one Unit Type question.
    ''' </summary>
    Private Class WindowInfo_WNAIV912
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Casting 0 gives the enum's zero value as the starting value, which remains when the
        ''' window is Nothing. InitOtherFields overwrites it from BaseProductType.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Copies the two scalar properties in one guarded step. Both keep their defaults if the
        ''' window is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub

        ''' <summary>
        ''' Reads Operating Panel (Exterior View) from the Unit Type group, with the usual
        ''' per-question parent fallback.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            ' The question name includes the parenthesised text, and the same string is passed to
            ' both lookups.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", dummyGroup, Q2_UnitType_OperatingPanelExteriorView)
            End If

            ' The answer field stays Nothing unless the question was found on this window or its
            ' parent.
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, then runs InitOtherFields before the single question pass.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Minimal snapshot of two Hardware answers. It has no series ID field and no InitOtherFields
    ''' step.
    ''' </summary>
    Private Class WindowInfo_WNAIV854
        ''' <summary>
        ''' Nothing here leaves both question and answer fields unassigned.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow

        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_LockType As Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Q3_Hardware_LockColor As Question
        Public QV3_Hardware_LockColorAnswer As String

        ''' <summary>
        ''' Lock Type and Lock Color come from the window's Hardware group first, then from the
        ''' parent for whichever is missing.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
                Q3_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
            End If

            ' Each missing question is searched for separately, so the parent may supply one of
            ' the two while the window supplies the other.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", dummyGroup, Q2_Hardware_LockType)
                If Q3_Hardware_LockColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", dummyGroup, Q3_Hardware_LockColor)
            End If

            ' Both captures are independent. Either answer can be Nothing while the other holds a
            ' value.
            If Q2_Hardware_LockType IsNot Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Q3_Hardware_LockColor IsNot Nothing Then
                QV3_Hardware_LockColorAnswer = Q3_Hardware_LockColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only one init step is needed, so the constructor stores the window and runs it.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the Unit Type Assembly answer and the Hardware Lock Type answer, with no scalar
    ''' fields.
    ''' </summary>
    Private Class WindowInfo_WNAIV867
        Public oWindow As WeltaRia.AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String

        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_LockType As Question
        Public QV4_Hardware_LockTypeAnswer As String

        ''' <summary>
        ''' Unit Type pass reading Assembly, with fallback to the parent when the window's group
        ''' lacks it.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If

            ' Without a parent window, Assembly is taken only from this window.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_UnitType_Assembly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", dummyGroup, Q2_UnitType_Assembly)
            End If

            If Q2_UnitType_Assembly IsNot Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Hardware pass reading Lock Type alone, with the same three stages.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Group3_Hardware = oWindow.QuestionGroups("Hardware")
            If Group3_Hardware IsNot Nothing Then
                Q4_Hardware_LockType = Group3_Hardware.Questions("Lock Type")
            End If

            ' FindQuestion is reached only when Lock Type was not found locally.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q4_Hardware_LockType Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", dummyGroup, Q4_Hardware_LockType)
            End If

            If Q4_Hardware_LockType IsNot Nothing Then
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The two passes write separate fields, so their order does not affect the result. Both
        ''' rely on the window being stored first.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV846
        ''' <summary>
        ''' Read by every init method below, each of which returns early when it is Nothing.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Copied by InitOtherFields. It stays 0 if the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Unit Type group, from which only Product Branding is read.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String

        ''' <summary>
        ''' Hardware group, from which Lock Color and Keyed Option are read.
        ''' </summary>
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_LockColor As Question
        Public QV4_Hardware_LockColorAnswer As String
        Public Q8_Hardware_KeyedOption As Question
        Public QV8_Hardware_KeyedOptionAnswer As String

        ''' <summary>
        ''' The group and one of its questions share the name Base Color, so both strings below are
        ''' "Base Color".
        ''' </summary>
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String
        Public Q7_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV7_BaseColor_ExteriorAluminumBaseColorAnswer As String

        ''' <summary>
        ''' Copies the series ID from the window, guarded against a Nothing window.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Product Branding pass. The window's own group is checked first, then the parent.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")
            End If

            ' Only a still-missing Product Branding question reaches the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q2_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", dummyGroup, Q2_UnitType_ProductBranding)
            End If

            ' The captured backend name is fixed at this point. Later changes to the answer are
            ' not reflected in this field.
            If Q2_UnitType_ProductBranding IsNot Nothing Then
                QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Hardware pass for Lock Color and Keyed Option. The two are looked up and captured
        ''' independently.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Group3_Hardware = oWindow.QuestionGroups("Hardware")
            If Group3_Hardware IsNot Nothing Then
                Q4_Hardware_LockColor = Group3_Hardware.Questions("Lock Color")
                Q8_Hardware_KeyedOption = Group3_Hardware.Questions("Keyed Option")
            End If

            ' The parent is searched once for each question the window did not supply.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q4_Hardware_LockColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", dummyGroup, Q4_Hardware_LockColor)
                If Q8_Hardware_KeyedOption Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", dummyGroup, Q8_Hardware_KeyedOption)
            End If

            If Q4_Hardware_LockColor IsNot Nothing Then
                QV4_Hardware_LockColorAnswer = Q4_Hardware_LockColor.CurrentAnswerBackendName
            End If
            If Q8_Hardware_KeyedOption IsNot Nothing Then
                QV8_Hardware_KeyedOptionAnswer = Q8_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Base Color pass for Base Color and Exterior Aluminum Base Color.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If

            Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group5_BaseColor IsNot Nothing Then
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions("Base Color")
                Q7_BaseColor_ExteriorAluminumBaseColor = Group5_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            ' Example: if the window's Base Color group has Base Color but not Exterior Aluminum
            ' Base Color, only the second line calls FindQuestion.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim dummyGroup As QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", dummyGroup, Q6_BaseColor_BaseColor)
                If Q7_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", dummyGroup, Q7_BaseColor_ExteriorAluminumBaseColor)
            End If

            ' Each answer is captured only when its question was found. Otherwise the field stays
            ' Nothing.
            If Q6_BaseColor_BaseColor IsNot Nothing Then
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q7_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV7_BaseColor_ExteriorAluminumBaseColorAnswer = Q7_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

    End Class

End Class
