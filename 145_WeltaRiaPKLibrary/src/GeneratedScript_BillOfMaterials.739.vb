' Builds per-window snapshot objects for bill-of-materials scripting. Each nested WindowInfo class
' takes an AWindow in its constructor and copies values out of it: the series ID, named question
' groups and their questions, the current backend answer names and, in some classes, the Frame
' Width dimension. Every constructor stores the window first and then runs its Init methods, and
' each Init method returns early when the window is Nothing, so a Nothing window yields an object
' holding only field defaults. Questions are looked up first in the window's own named group, and
' only those still missing are searched for through the parent window's FindQuestion. Answers and
' dimension values are read once, so the fields reflect the window as it stood when the object was
' built. Option Strict Off permits implicit narrowing conversions and late binding throughout the
' file.
Option Strict Off

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPC525
        'Question info from Group: Hardware
        'Question: Lock Type


#Region "Init Methods"
        ''' <summary>
        ''' Resolves the Lock Type question in three steps: the window's own Hardware group, then
        ''' the parent window's search if the question is still Nothing, then a copy of its current
        ''' backend answer name. Each step tolerates the step before it finding nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' Without a window there is nothing to read, so every field this method sets keeps its
            ' default and the answer string stays Nothing.
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Hardware
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            ' The indexer result is tested before use, so a window without a Hardware group goes
            ' on to the parent fallback instead of calling Questions on Nothing.
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
            End If

            ' The parent search is only a fallback: a question already found in this window's own
            ' group is never replaced. With no parent window, a missing question simply stays
            ' Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Receives whatever group FindQuestion reports, but its value is never read
                ' afterwards. The Hardware group field therefore stays as found on this window,
                ' possibly Nothing, even when the question itself comes from the parent.
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q2_Hardware_LockType Is Nothing Then
                    ' FindQuestion is relied on to fill the question field through its last
                    ' argument. The field is passed directly so the callee can write into it, and
                    ' the Nothing check below is what detects a failed search.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", aQGIgnore, Q2_Hardware_LockType)
                End If
            End If

            'Init the question values if available
            If Not Q2_Hardware_LockType Is Nothing Then
                ' Copies the backend name of the answer once, at construction. This code does not
                ' refresh the string afterwards, so later changes to the question's answer are not
                ' reflected in it.
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If

        End Sub

#End Region

        ''' <summary>
        ''' The window must be stored before the Init calls because each of them reads Me.oWindow
        ''' rather than taking a parameter. InitOtherFields runs before the question lookup.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Follows the same lookup pattern as the class above, for the Hardware group's Footlock
    ''' question only. It keeps no series ID and has no InitOtherFields.
    ''' </summary>
    Private Class WindowInfo_WNPC526
        Public oWindow As AWindow
        'Question info from Group: Hardware
        Public Group1_Hardware As QuestionGroup
        'Question: Footlock
        Public Q2_Hardware_Footlock As Question
        ''' <summary>
        ''' Stays Nothing when neither this window's Hardware group nor the parent search yields a
        ''' Footlock question, and also when the window is Nothing.
        ''' </summary>
        Public QV2_Hardware_FootlockAnswer As String


#Region "Init Methods"
        ''' <summary>
        ''' Lookup precedence example: if this window's Hardware group holds Footlock, the parent is
        ''' never consulted. If the group exists but lacks Footlock, or the group itself is absent,
        ''' FindQuestion is tried on the parent with the names Hardware and Footlock.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Hardware
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
            End If

            ' A window with no parent gets no fallback, so the question can remain Nothing past
            ' this point and the answer field keeps its default.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q2_Hardware_Footlock Is Nothing Then
                    ' The parent search uses the same group and question text as the local lookup.
                    ' Both strings must change together if either name changes.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", aQGIgnore, Q2_Hardware_Footlock)
                End If
            End If

            'Init the question values if available
            If Not Q2_Hardware_Footlock Is Nothing Then
                ' Runs only when one of the two lookups produced a question, whichever one
                ' supplied it.
                QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Only questions are initialised here, so construction is one early-exit check on the
        ''' window followed by the Footlock lookup.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds just the window and a copy of its series ID, with no questions or dimensions.
    ''' </summary>
    Private Class WindowInfo_WNPC521
        Public oWindow As AWindow
        ''' <summary>
        ''' Stays 0 when the window is Nothing, because InitOtherFields exits before reading
        ''' SeriesID.
        ''' </summary>
        Public iSeriesID As Integer = 0


#Region "Init Methods"
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' Read once; the field does not follow later changes to the window's SeriesID.
            iSeriesID = oWindow.SeriesID

        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            ' Storing the window before InitOtherFields is required, since that method reads the
            ' field, not the constructor parameter.
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID and both Base Color questions. One group lookup serves both
    ''' questions, and each question falls back to the parent on its own.
    ''' </summary>
    Private Class WindowInfo_WNPC511
        Public oWindow As AWindow
        Public iSeriesID As Integer = 0
        'Question info from Group: Base Color
        Public Group1_BaseColor As QuestionGroup
        'Question: Base Color
        Public Q2_BaseColor_BaseColor As Question
        ''' <summary>
        ''' Keeps Nothing unless a Base Color question is found locally or through the parent.
        ''' </summary>
        Public QV2_BaseColor_BaseColorAnswer As String
        'Question: Exterior Aluminum Base Color
        Public Q3_BaseColor_ExteriorAluminumBaseColor As Question
        ''' <summary>
        ''' Filled independently of the Base Color answer above, so either string can be set while
        ''' the other stays Nothing.
        ''' </summary>
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String


#Region "Init Methods"
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' Copied before the question lookup runs, but it does not depend on it. The two Init
            ' methods share only oWindow.
            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Each question is resolved independently. For example, if the group holds Base Color but
        ''' not Exterior Aluminum Base Color, only the second goes to the parent search, and the two
        ''' answers may then come from different windows.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Base Color
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            ' Both questions come from the same group lookup, so a missing group leaves both
            ' Nothing and sends both to the parent search below.
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' One discard variable serves both FindQuestion calls. Whatever the first call
                ' leaves in it is passed into the second, and neither result is used.
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q2_BaseColor_BaseColor Is Nothing Then
                    ' The group and the question share the name Base Color, so both string
                    ' arguments are identical here.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", aQGIgnore, Q2_BaseColor_BaseColor)
                End If
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    ' Checked separately from the previous call, so a Base Color found in the
                    ' parent does not stop this second search.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", aQGIgnore, Q3_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If

            'Init the question values if available
            If Not Q2_BaseColor_BaseColor Is Nothing Then
                ' Each answer is copied under its own Nothing check, so one missing question never
                ' blocks reading the other.
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Not Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Runs InitOtherFields and then InitQuestions1. Both exit early on a Nothing window,
        ''' leaving iSeriesID at 0 and both answers Nothing.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Adds a dimension to the question pattern. Besides the series ID and the Frame group's
    ''' Interior Frame Material answer, it copies the Frame Width value.
    ''' </summary>
    Private Class WindowInfo_WNPC512
        Public oWindow As AWindow
        Public iSeriesID As Integer = 0
        'Question info from Group: Frame
        Public Group1_Frame As QuestionGroup
        'Question: Interior Frame Material
        Public Q2_Frame_InteriorFrameMaterial As Question
        ''' <summary>
        ''' Nothing unless Interior Frame Material is found in this window's Frame group or through
        ''' the parent.
        ''' </summary>
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        ''' <summary>
        ''' Set by FindDimension through its second argument; stays Nothing when no Frame Width
        ''' dimension is reported.
        ''' </summary>
        Public D3_FrameWidthFree As Dimension
        ''' <summary>
        ''' Keeps -1 when the window is Nothing or no Frame Width dimension is found, so a caller
        ''' can compare against -1 to tell whether a width was read.
        ''' </summary>
        Public DV3_FrameWidthValue As Single = -1 'Init to -1 as that's not a typical value... -3.4028235E+38 is too hard to deal with

#Region "Init Methods"
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Frame
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                ' A window without a Frame group leaves this question Nothing until the parent
                ' search below.
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' Reached only when the window has a parent and the local lookup failed;
                    ' otherwise the question stays as the local lookup left it.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", aQGIgnore, Q2_Frame_InteriorFrameMaterial)
                End If
            End If

            'Init the question values if available
            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Reads the Frame Width dimension into both the object field and the numeric field. Unlike
        ''' the question lookups, no parent fallback is written here; whatever search FindDimension
        ''' performs is the only one.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' The dimension object arrives through the second argument. The field keeps its
            ' default of Nothing if FindDimension does not set it.
            oWindow.FindDimension("Frame Width", D3_FrameWidthFree)
            If Not D3_FrameWidthFree Is Nothing Then
                ' Copies the numeric value once into the Single field. With Option Strict Off,
                ' Value is converted implicitly if it is not already a Single.
                DV3_FrameWidthValue = D3_FrameWidthFree.Value
            End If

        End Sub

#End Region

        ''' <summary>
        ''' The three Init methods each depend only on oWindow, so their relative order does not
        ''' affect the result; only the assignment of oWindow must come first.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and initialisation as WNPC512: the series ID, the Interior Frame Material answer
    ''' from the Frame group, and the Frame Width value.
    ''' </summary>
    Private Class WindowInfo_WNPC513
        Public oWindow As AWindow
        Public iSeriesID As Integer = 0
        'Question info from Group: Frame
        Public Group1_Frame As QuestionGroup
        'Question: Interior Frame Material
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        Public D3_FrameWidthFree As Dimension
        ''' <summary>
        ''' As in WNPC512, -1 survives construction whenever no Frame Width dimension is supplied.
        ''' </summary>
        Public DV3_FrameWidthValue As Single = -1 'Init to -1 as that's not a typical value... -3.4028235E+38 is too hard to deal with

#Region "Init Methods"
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Frame
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                ' The question text must match the group's entry exactly as written for the local
                ' lookup to succeed; otherwise the parent search is the only route.
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' The discard variable receives the reported group, but the Frame group field
                    ' is not updated from it.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", aQGIgnore, Q2_Frame_InteriorFrameMaterial)
                End If
            End If

            'Init the question values if available
            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' The dimension is looked up by name on this window alone, with no parent fallback
            ' coded here.
            oWindow.FindDimension("Frame Width", D3_FrameWidthFree)
            If Not D3_FrameWidthFree Is Nothing Then
                DV3_FrameWidthValue = D3_FrameWidthFree.Value
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Ordering matches WNPC512: store the window, then series ID, questions and dimension.
        ''' Each step exits early on a Nothing window.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub
    End Class

    ''' <summary>
    ''' Identical in shape to WNPC521: it holds only the window and its series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC514
        Public oWindow As AWindow
        Public iSeriesID As Integer = 0


#Region "Init Methods"
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' With a Nothing window this line is skipped, and iSeriesID keeps its initial value of
            ' 0.
            iSeriesID = oWindow.SeriesID

        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID and the Screen group's Screen Handle Model answer.
    ''' </summary>
    Private Class WindowInfo_WNPC507
        Public oWindow As AWindow
        Public iSeriesID As Integer = 0
        'Question info from Group: Screen
        Public Group1_Screen As QuestionGroup
        'Question: Screen Handle Model
        Public Q2_Screen_ScreenHandleModel As Question
        ''' <summary>
        ''' Nothing when the question is found neither locally nor in the parent, or when the window
        ''' is Nothing.
        ''' </summary>
        Public QV2_Screen_ScreenHandleModelAnswer As String


#Region "Init Methods"
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Screen
            Group1_Screen = oWindow.QuestionGroups("Screen")
            If Not Group1_Screen Is Nothing Then
                ' A window without a Screen group goes straight to the parent search, if it has a
                ' parent.
                Q2_Screen_ScreenHandleModel = Group1_Screen.Questions("Screen Handle Model")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q2_Screen_ScreenHandleModel Is Nothing Then
                    ' The parent search runs only for a question still Nothing after the local
                    ' group lookup.
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Model", aQGIgnore, Q2_Screen_ScreenHandleModel)
                End If
            End If

            'Init the question values if available
            If Not Q2_Screen_ScreenHandleModel Is Nothing Then
                ' Copied once at construction, like every answer field in this file.
                QV2_Screen_ScreenHandleModelAnswer = Q2_Screen_ScreenHandleModel.CurrentAnswerBackendName
            End If

        End Sub

#End Region

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' The widest snapshot here: the series ID, two assembly-name flag pairs, and nineteen
    ''' questions across six groups. Each group is resolved by its own InitQuestions method.
    ''' </summary>
    Private Class WindowInfo_WNPC495
        Public oWindow As AWindow
        Public iSeriesID As Integer = 0
        ''' <summary>
        ''' Starts True, paired with CF_DoesAssemblyNameContainExteriorRow, which starts False.
        ''' InitOtherFields sets neither field.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        ''' <summary>
        ''' Same pairing for the interior check: the NotSet flag starts True and the CF_ value
        ''' starts False, and no Init method here assigns them.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        'Question info from Group: Hardware
        Public Group1_Hardware As QuestionGroup
        'Question: Lock Type
        Public Q2_Hardware_LockType As Question
        ''' <summary>
        ''' Field numbers come from one sequence shared by groups and questions. Hardware is Group1
        ''' while its questions are Q2, Q14, Q20, Q23 and Q24; the numbers in between belong to
        ''' other groups and questions.
        ''' </summary>
        Public QV2_Hardware_LockTypeAnswer As String
        'Question: Cut Panel Handle
        Public Q14_Hardware_CutPanelHandle As Question
        Public QV14_Hardware_CutPanelHandleAnswer As String
        'Question: Luma Exterior Handle Color
        Public Q20_Hardware_LumaExteriorHandleColor As Question
        Public QV20_Hardware_LumaExteriorHandleColorAnswer As String
        'Question: Luma Interior Handle Color
        Public Q23_Hardware_LumaInteriorHandleColor As Question
        Public QV23_Hardware_LumaInteriorHandleColorAnswer As String
        'Question: Lock Color
        Public Q24_Hardware_LockColor As Question
        Public QV24_Hardware_LockColorAnswer As String
        'Question info from Group: Unit Type
        Public Group3_UnitType As QuestionGroup
        'Question: Product Branding
        Public Q4_UnitType_ProductBranding As Question
        ''' <summary>
        ''' The only question read from the Unit Type group, through InitQuestions2.
        ''' </summary>
        Public QV4_UnitType_ProductBrandingAnswer As String
        'Question info from Group: Base Color
        Public Group5_BaseColor As QuestionGroup
        'Question: Base Color
        Public Q6_BaseColor_BaseColor As Question
        ''' <summary>
        ''' Group and question share the name Base Color, as in WNPC511.
        ''' </summary>
        Public QV6_BaseColor_BaseColorAnswer As String
        'Question: Exterior Aluminum Base Color
        Public Q19_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV19_BaseColor_ExteriorAluminumBaseColorAnswer As String
        'Question: Interior Aluminum Base Color
        Public Q22_BaseColor_InteriorAluminumBaseColor As Question
        Public QV22_BaseColor_InteriorAluminumBaseColorAnswer As String
        'Question info from Group: Color / Finish
        Public Group7_ColorFinish As QuestionGroup
        'Question: Paint
        Public Q8_ColorFinish_Paint As Question
        ''' <summary>
        ''' The Color / Finish group holds six questions, Q8 to Q11, Q21 and Q25, all resolved in
        ''' InitQuestions4.
        ''' </summary>
        Public QV8_ColorFinish_PaintAnswer As String
        'Question: Paint Mortise Handle
        Public Q9_ColorFinish_PaintMortiseHandle As Question
        Public QV9_ColorFinish_PaintMortiseHandleAnswer As String
        'Question: Interior Color
        Public Q10_ColorFinish_InteriorColor As Question
        Public QV10_ColorFinish_InteriorColorAnswer As String
        'Question: Paint Color
        Public Q11_ColorFinish_PaintColor As Question
        Public QV11_ColorFinish_PaintColorAnswer As String
        'Question: Exterior Color
        Public Q21_ColorFinish_ExteriorColor As Question
        Public QV21_ColorFinish_ExteriorColorAnswer As String
        'Question: Interior Handle Color
        Public Q25_ColorFinish_InteriorHandleColor As Question
        Public QV25_ColorFinish_InteriorHandleColorAnswer As String
        'Question info from Group: Frame
        Public Group12_Frame As QuestionGroup
        'Question: Complete Door
        Public Q13_Frame_CompleteDoor As Question
        ''' <summary>
        ''' The Frame group here supplies Complete Door rather than the Interior Frame Material
        ''' question read by WNPC512 and WNPC513.
        ''' </summary>
        Public QV13_Frame_CompleteDoorAnswer As String
        'Question info from Group: Screen
        Public Group15_Screen As QuestionGroup
        'Question: Screen Side
        Public Q16_Screen_ScreenSide As Question
        ''' <summary>
        ''' The first of the three Screen questions resolved in InitQuestions6.
        ''' </summary>
        Public QV16_Screen_ScreenSideAnswer As String
        'Question: Luma Panel Setup
        Public Q17_Screen_LumaPanelSetup As Question
        Public QV17_Screen_LumaPanelSetupAnswer As String
        'Question: Luma Screen Configuration
        Public Q18_Screen_LumaScreenConfiguration As Question
        Public QV18_Screen_LumaScreenConfigurationAnswer As String

#Region "Init Methods"
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If

            ' The series ID is copied before any question lookup but is independent of all of
            ' them.
            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Handles the five Hardware questions. Each is looked up in this window's group first, and
        ''' each question still missing gets its own parent search, so the result can mix local and
        ''' parent questions.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Hardware
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            ' One group lookup feeds all five questions. A missing Hardware group leaves all five
            ' Nothing for the parent searches below.
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
                Q14_Hardware_CutPanelHandle = Group1_Hardware.Questions("Cut Panel Handle")
                Q20_Hardware_LumaExteriorHandleColor = Group1_Hardware.Questions("Luma Exterior Handle Color")
                Q23_Hardware_LumaInteriorHandleColor = Group1_Hardware.Questions("Luma Interior Handle Color")
                Q24_Hardware_LockColor = Group1_Hardware.Questions("Lock Color")
            End If

            ' With no parent window, any Hardware question not found locally stays Nothing, and
            ' its answer string keeps its default.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q2_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", aQGIgnore, Q2_Hardware_LockType)
                End If
                If Q14_Hardware_CutPanelHandle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Cut Panel Handle", aQGIgnore, Q14_Hardware_CutPanelHandle)
                End If
                If Q20_Hardware_LumaExteriorHandleColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Luma Exterior Handle Color", aQGIgnore, Q20_Hardware_LumaExteriorHandleColor)
                End If
                If Q23_Hardware_LumaInteriorHandleColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Luma Interior Handle Color", aQGIgnore, Q23_Hardware_LumaInteriorHandleColor)
                End If
                If Q24_Hardware_LockColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Color", aQGIgnore, Q24_Hardware_LockColor)
                End If
            End If

            'Init the question values if available
            If Not Q2_Hardware_LockType Is Nothing Then
                ' Each answer has its own Nothing check, so one unresolved question does not
                ' prevent reading the others.
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
            If Not Q14_Hardware_CutPanelHandle Is Nothing Then
                QV14_Hardware_CutPanelHandleAnswer = Q14_Hardware_CutPanelHandle.CurrentAnswerBackendName
            End If
            If Not Q20_Hardware_LumaExteriorHandleColor Is Nothing Then
                QV20_Hardware_LumaExteriorHandleColorAnswer = Q20_Hardware_LumaExteriorHandleColor.CurrentAnswerBackendName
            End If
            If Not Q23_Hardware_LumaInteriorHandleColor Is Nothing Then
                QV23_Hardware_LumaInteriorHandleColorAnswer = Q23_Hardware_LumaInteriorHandleColor.CurrentAnswerBackendName
            End If
            If Not Q24_Hardware_LockColor Is Nothing Then
                QV24_Hardware_LockColorAnswer = Q24_Hardware_LockColor.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves the single Unit Type question, Product Branding, with the same
        ''' local-then-parent order.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Unit Type
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            ' The Unit Type group field is only ever set from this window, never from the parent
            ' search.
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_ProductBranding = Group3_UnitType.Questions("Product Branding")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q4_UnitType_ProductBranding Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", aQGIgnore, Q4_UnitType_ProductBranding)
                End If
            End If

            'Init the question values if available
            If Not Q4_UnitType_ProductBranding Is Nothing Then
                ' Nothing when Product Branding was not found by either lookup.
                QV4_UnitType_ProductBrandingAnswer = Q4_UnitType_ProductBranding.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves the three Base Color questions. This class reads Interior Aluminum Base Color
        ''' in addition to the two read by WNPC511.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Base Color
            Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group5_BaseColor Is Nothing Then
                ' All three questions come from one group lookup; a missing group sends all three
                ' to the parent search.
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions("Base Color")
                Q19_BaseColor_ExteriorAluminumBaseColor = Group5_BaseColor.Questions("Exterior Aluminum Base Color")
                Q22_BaseColor_InteriorAluminumBaseColor = Group5_BaseColor.Questions("Interior Aluminum Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q6_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", aQGIgnore, Q6_BaseColor_BaseColor)
                End If
                If Q19_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", aQGIgnore, Q19_BaseColor_ExteriorAluminumBaseColor)
                End If
                If Q22_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                    ' Each parent search is guarded separately, so only the questions still
                    ' Nothing are searched for.
                    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", aQGIgnore, Q22_BaseColor_InteriorAluminumBaseColor)
                End If
            End If

            'Init the question values if available
            If Not Q6_BaseColor_BaseColor Is Nothing Then
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Not Q19_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV19_BaseColor_ExteriorAluminumBaseColorAnswer = Q19_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
            If Not Q22_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                QV22_BaseColor_InteriorAluminumBaseColorAnswer = Q22_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' The group name contains spaces and a slash, and the same exact text goes to the indexer
        ''' and to each of the six parent searches. Changing the group name means changing all seven
        ''' strings.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Color / Finish
            Group7_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            ' All six Color / Finish questions are fetched from the one group object found above.
            If Not Group7_ColorFinish Is Nothing Then
                Q8_ColorFinish_Paint = Group7_ColorFinish.Questions("Paint")
                Q9_ColorFinish_PaintMortiseHandle = Group7_ColorFinish.Questions("Paint Mortise Handle")
                Q10_ColorFinish_InteriorColor = Group7_ColorFinish.Questions("Interior Color")
                Q11_ColorFinish_PaintColor = Group7_ColorFinish.Questions("Paint Color")
                Q21_ColorFinish_ExteriorColor = Group7_ColorFinish.Questions("Exterior Color")
                Q25_ColorFinish_InteriorHandleColor = Group7_ColorFinish.Questions("Interior Handle Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q8_ColorFinish_Paint Is Nothing Then
                    ' Only reached for Paint when the local lookup left it Nothing and the window
                    ' has a parent.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", aQGIgnore, Q8_ColorFinish_Paint)
                End If
                If Q9_ColorFinish_PaintMortiseHandle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Mortise Handle", aQGIgnore, Q9_ColorFinish_PaintMortiseHandle)
                End If
                If Q10_ColorFinish_InteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", aQGIgnore, Q10_ColorFinish_InteriorColor)
                End If
                If Q11_ColorFinish_PaintColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", aQGIgnore, Q11_ColorFinish_PaintColor)
                End If
                If Q21_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", aQGIgnore, Q21_ColorFinish_ExteriorColor)
                End If
                If Q25_ColorFinish_InteriorHandleColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Handle Color", aQGIgnore, Q25_ColorFinish_InteriorHandleColor)
                End If
            End If

            'Init the question values if available
            If Not Q8_ColorFinish_Paint Is Nothing Then
                ' Each of the six answers is copied under its own check, so the set of filled
                ' answer strings can be any subset of the six.
                QV8_ColorFinish_PaintAnswer = Q8_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Not Q9_ColorFinish_PaintMortiseHandle Is Nothing Then
                QV9_ColorFinish_PaintMortiseHandleAnswer = Q9_ColorFinish_PaintMortiseHandle.CurrentAnswerBackendName
            End If
            If Not Q10_ColorFinish_InteriorColor Is Nothing Then
                QV10_ColorFinish_InteriorColorAnswer = Q10_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If Not Q11_ColorFinish_PaintColor Is Nothing Then
                QV11_ColorFinish_PaintColorAnswer = Q11_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
            If Not Q21_ColorFinish_ExteriorColor Is Nothing Then
                QV21_ColorFinish_ExteriorColorAnswer = Q21_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Not Q25_ColorFinish_InteriorHandleColor Is Nothing Then
                QV25_ColorFinish_InteriorHandleColorAnswer = Q25_ColorFinish_InteriorHandleColor.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves Complete Door from the Frame group. The group field here is Group12_Frame,
        ''' separate from the Frame fields of the other classes.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions5()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Frame
            Group12_Frame = oWindow.QuestionGroups("Frame")
            If Not Group12_Frame Is Nothing Then
                Q13_Frame_CompleteDoor = Group12_Frame.Questions("Complete Door")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q13_Frame_CompleteDoor Is Nothing Then
                    ' The parent fallback for Complete Door is tried only when this window has a
                    ' parent and the local group lacked the question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", aQGIgnore, Q13_Frame_CompleteDoor)
                End If
            End If

            'Init the question values if available
            If Not Q13_Frame_CompleteDoor Is Nothing Then
                QV13_Frame_CompleteDoorAnswer = Q13_Frame_CompleteDoor.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Resolves the three Screen questions, following the same local-then-parent rule per
        ''' question.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitQuestions6()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            'Init questions for group: Screen
            Group15_Screen = oWindow.QuestionGroups("Screen")
            ' A missing Screen group leaves all three Screen questions Nothing before the parent
            ' searches.
            If Not Group15_Screen Is Nothing Then
                Q16_Screen_ScreenSide = Group15_Screen.Questions("Screen Side")
                Q17_Screen_LumaPanelSetup = Group15_Screen.Questions("Luma Panel Setup")
                Q18_Screen_LumaScreenConfiguration = Group15_Screen.Questions("Luma Screen Configuration")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim aQGIgnore As QuestionGroup = Nothing
                'Try to get it first from the Group
                If Q16_Screen_ScreenSide Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", aQGIgnore, Q16_Screen_ScreenSide)
                End If
                If Q17_Screen_LumaPanelSetup Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", aQGIgnore, Q17_Screen_LumaPanelSetup)
                End If
                If Q18_Screen_LumaScreenConfiguration Is Nothing Then
                    ' The discard variable is shared by all three Screen searches, and its
                    ' contents are never read.
                    oWindow.ParentWindow.FindQuestion("Screen", "Luma Screen Configuration", aQGIgnore, Q18_Screen_LumaScreenConfiguration)
                End If
            End If

            'Init the question values if available
            If Not Q16_Screen_ScreenSide Is Nothing Then
                QV16_Screen_ScreenSideAnswer = Q16_Screen_ScreenSide.CurrentAnswerBackendName
            End If
            If Not Q17_Screen_LumaPanelSetup Is Nothing Then
                QV17_Screen_LumaPanelSetupAnswer = Q17_Screen_LumaPanelSetup.CurrentAnswerBackendName
            End If
            If Not Q18_Screen_LumaScreenConfiguration Is Nothing Then
                QV18_Screen_LumaScreenConfigurationAnswer = Q18_Screen_LumaScreenConfiguration.CurrentAnswerBackendName
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Runs InitOtherFields and then one InitQuestions method per group. The methods share no
        ''' state beyond oWindow, so each would fill the same fields in any order, and a Nothing
        ''' window makes all seven return at once.
        ''' </summary>
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
        End Sub
    End Class

End Class
