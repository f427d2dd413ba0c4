' Builds per-window snapshots of configuration data: each private nested class takes one AWindow
' and, in its constructor, copies selected window properties and question answers into public
' fields. Every question is looked up first in the window's own named group and, only if that
' leaves it Nothing, through the parent window's FindQuestion. The answer's backend name is then
' read from whichever question was found. Nothing here refreshes the fields after construction, so
' readers see values as they stood when the object was built. Option Strict Off applies to the
' whole file and permits late binding and implicit narrowing conversions.
Option Strict Off

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Holds the Door Panel slab and moulding questions, the Sidelite Panel style question, their
    ''' answers and four flag pairs for one window. Only the constructor fills the question fields.
    ''' </summary>
    Private Class WindowInfo_WNAE151
        ''' <summary>
        ''' Every Init method reads this field. If it is Nothing they all return at once, and every
        ''' other field keeps its declared default: Nothing for groups, questions and answers.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts as the ProductTypes member whose underlying value is 0, and stays there when the
        ''' window is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = _
        CType(0, ProductTypes)

        ''' <summary>
        ''' Copies the window's product type. The guard lets a Nothing window yield an object full
        ''' of defaults instead of a null reference failure.
        ''' </summary>
        <JitInPKCaching()> _
                    Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType

        End Sub
        ''' <summary>
        ''' Resolves both Door Panel questions in two passes: first from this window's own group,
        ''' then from the parent for whichever is still missing. Only after both passes does it read
        ''' answers, so an answer can come from either source.
        ''' </summary>
        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A Nothing group skips the local pass entirely and leaves both questions to the
            ' parent lookup.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
                Q5_DoorPanel_PrestigeMouldingStyle = Group1_DoorPanel.Questions("Prestige Moulding Style")
            End If
            ' Example: the local group yields Steel Slab Style but Nothing for Prestige Moulding
            ' Style. Q2 is set locally and its If below is skipped, so only Q5 is searched on the
            ' parent. Without a parent window, Q5 and its answer stay Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' One scratch group variable is handed to both FindQuestion calls, and this method
                ' never reads it afterwards.
                Dim oGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
                If Q5_DoorPanel_PrestigeMouldingStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Prestige Moulding Style", oGroup, Q5_DoorPanel_PrestigeMouldingStyle)
                End If
            End If
            ' Answers are read only after both passes. Reading them earlier would miss questions
            ' found only on the parent. A question found by neither pass leaves its answer field
            ' Nothing.
            If Not Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                ' CurrentAnswerBackendName is read once here. Later changes to the question's
                ' answer do not reach this string.
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
            If Not Q5_DoorPanel_PrestigeMouldingStyle Is Nothing Then
                QV5_DoorPanel_PrestigeMouldingStyleAnswer = Q5_DoorPanel_PrestigeMouldingStyle.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Same two-pass lookup as InitQuestions1, applied to the single Sidelite Panel question.
        ''' It runs independently, so one panel can resolve while the other stays Nothing.
        ''' </summary>
        <JitInPKCaching()> _
                    Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' The window must be stored before the Init calls, because each of them reads the field
        ''' rather than a parameter.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
        ''' <summary>
        ''' Holds only what the window's own group lookup returned. It is not filled from the
        ''' parent, so it can be Nothing even when its questions were found there.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String


        Public Q5_DoorPanel_PrestigeMouldingStyle As Question
        Public QV5_DoorPanel_PrestigeMouldingStyleAnswer As String


        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Each CFNotSet field in these pairs starts True and its partner starts False. No code in
        ''' this class changes either value.
        ''' </summary>
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean


        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean


        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean


        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean


    End Class

    ''' <summary>
    ''' Same layout and lookup order as WindowInfo_WNAE151, but limited to Steel Slab Style and
    ''' Steel Sidelite Style, with a single flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAE109
        Public oWindow As AWindow
        Public iPType As ProductTypes = _
        CType(0, ProductTypes)

        ''' <summary>
        ''' Reads the product type only. No question is touched here, so the order relative to the
        ''' question lookups does not change any result.
        ''' </summary>
        <JitInPKCaching()> _
                    Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType

        End Sub
        ''' <summary>
        ''' Local group first, then the parent for a still-missing question, then the answer read.
        ''' </summary>
        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            ' The parent fallback is skipped when the window has no parent. A question missing
            ' locally then stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Not Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Independent of the Door Panel lookup above: a missing Sidelite Panel group does not
            ' affect the Door Panel fields.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window, then runs the three initialisers in sequence. Each one guards against
        ''' a Nothing window on its own.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String


        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Starts True, with its partner starting False. This class sets neither afterwards.
        ''' </summary>
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean


    End Class

    ''' <summary>
    ''' Field-for-field the same as WindowInfo_WNAE109. The two are still distinct types, so an
    ''' instance of one cannot be assigned to a variable of the other.
    ''' </summary>
    Private Class WindowInfo_WNAE110
        Public oWindow As AWindow
        Public iPType As ProductTypes = _
        CType(0, ProductTypes)

        <JitInPKCaching()> _
                    Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A Nothing group leaves Steel Slab Style for the parent lookup.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            ' Runs only with a parent window, and only for a question the local pass left Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            ' Answer stays Nothing when neither the window nor its parent supplied the question.
            If Not Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Same two-pass pattern for the sidelite style question.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' The window is stored first because InitOtherFields and both question initialisers read
        ''' it.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String


        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Starts True, with its partner False. Nothing in this class changes them.
        ''' </summary>
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean


    End Class

    ''' <summary>
    ''' Has no product-type field and no InitOtherFields. The constructor runs only the Hardware
    ''' Type and Unit Type lookups.
    ''' </summary>
    Private Class WindowInfo_WNAE121
        Public oWindow As AWindow

        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Local Hardware group first. A Nothing result defers Hardware Type to the parent.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If
            ' Parent fallback for Hardware Type, used only when the local pass left it Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oGroup, Q2_Hardware_HardwareType)
                End If
            End If
            If Not Q2_Hardware_HardwareType Is Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group and its question are both named Unit Type, and the parent lookup passes
            ' that name for both arguments.
            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q4_UnitType_UnitType)
                End If
            End If
            ' The answer is set only when some pass found the question; otherwise it remains
            ' Nothing.
            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window and runs both question initialisers. No other window properties are
        ''' copied.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String


        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String


    End Class

    ''' <summary>
    ''' Collects the product type, the Direct Set Sidelite Options answer and the Sidelite Panel
    ''' Needed answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNAE122
        Public oWindow As AWindow
        Public iPType As ProductTypes = _
        CType(0, ProductTypes)

        <JitInPKCaching()> _
                    Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Direct Set Sidelite Options is looked up in the window's own Unit Type group before
            ' any parent search.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            ' Parent search happens only for a question the local group left Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oGroup, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If
            If Not Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Separate pass for Sidelite Panel Needed. Its result does not depend on the Unit Type
            ' lookup.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SidelitePanelNeeded = Group3_SidelitePanel.Questions("Sidelite Panel Needed")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SidelitePanelNeeded Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Panel Needed", oGroup, Q4_SidelitePanel_SidelitePanelNeeded)
                End If
            End If
            ' The answer is snapshotted here and left Nothing if the question was never found.
            If Not Q4_SidelitePanel_SidelitePanelNeeded Is Nothing Then
                QV4_SidelitePanel_SidelitePanelNeededAnswer = Q4_SidelitePanel_SidelitePanelNeeded.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window before the three initialisers that read it.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String


        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SidelitePanelNeeded As Question
        Public QV4_SidelitePanel_SidelitePanelNeededAnswer As String


    End Class

    ''' <summary>
    ''' The only class here that copies both ProductType and BaseProductType. It also resolves four
    ''' Hardware questions and one Unit Type question.
    ''' </summary>
    Private Class WindowInfo_WNAE123
        Public oWindow As AWindow
        Public iPType As ProductTypes = _
        CType(0, ProductTypes)
        ''' <summary>
        ''' Like iPType, starts as the ProductTypes member with value 0 and keeps it if the window
        ''' is Nothing.
        ''' </summary>
        Public iBasePType As ProductTypes = _
        CType(0, ProductTypes)

        <JitInPKCaching()> _
                    Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
            ' Read straight after ProductType, so both values are taken from the same window at
            ' construction.
            iBasePType = oWindow.BaseProductType

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' All four Hardware questions come from one local group. If it is Nothing, all four
            ' fall to the parent lookup.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
                Q3_Hardware_DoorKnocker = Group1_Hardware.Questions("Door Knocker")
                Q4_Hardware_PeepSite = Group1_Hardware.Questions("Peep Site")
                Q5_Hardware_MailSlot = Group1_Hardware.Questions("Mail Slot")
            End If
            ' Each question falls back on its own. Example: the local group supplies Hardware Type
            ' and Mail Slot but Nothing for Door Knocker and Peep Site, so exactly two
            ' FindQuestion calls are made. The scratch group variable is shared across them.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oGroup, Q2_Hardware_HardwareType)
                End If
                If Q3_Hardware_DoorKnocker Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Door Knocker", oGroup, Q3_Hardware_DoorKnocker)
                End If
                If Q4_Hardware_PeepSite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", oGroup, Q4_Hardware_PeepSite)
                End If
                If Q5_Hardware_MailSlot Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", oGroup, Q5_Hardware_MailSlot)
                End If
            End If
            ' The four answers are read after all fallbacks. Each stays Nothing if its question
            ' was never found.
            If Not Q2_Hardware_HardwareType Is Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
            If Not Q3_Hardware_DoorKnocker Is Nothing Then
                QV3_Hardware_DoorKnockerAnswer = Q3_Hardware_DoorKnocker.CurrentAnswerBackendName
            End If
            If Not Q4_Hardware_PeepSite Is Nothing Then
                QV4_Hardware_PeepSiteAnswer = Q4_Hardware_PeepSite.CurrentAnswerBackendName
            End If
            If Not Q5_Hardware_MailSlot Is Nothing Then
                QV5_Hardware_MailSlotAnswer = Q5_Hardware_MailSlot.CurrentAnswerBackendName
            End If

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group number 6 and question number 7 continue the numbering from the Hardware
            ' fields; the lookup itself follows the same two passes.
            Group6_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group6_UnitType Is Nothing Then
                Q7_UnitType_DirectSetSideliteOptions = Group6_UnitType.Questions("Direct Set Sidelite Options")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q7_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oGroup, Q7_UnitType_DirectSetSideliteOptions)
                End If
            End If
            If Not Q7_UnitType_DirectSetSideliteOptions Is Nothing Then
                QV7_UnitType_DirectSetSideliteOptionsAnswer = Q7_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Stores the window, then copies the product types, then runs the two question
        ''' initialisers.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String


        Public Q3_Hardware_DoorKnocker As Question
        Public QV3_Hardware_DoorKnockerAnswer As String


        Public Q4_Hardware_PeepSite As Question
        Public QV4_Hardware_PeepSiteAnswer As String


        Public Q5_Hardware_MailSlot As Question
        Public QV5_Hardware_MailSlotAnswer As String


        Public Group6_UnitType As QuestionGroup
        Public Q7_UnitType_DirectSetSideliteOptions As Question
        Public QV7_UnitType_DirectSetSideliteOptionsAnswer As String


    End Class

    ''' <summary>
    ''' Copies the window's shape rather than its product type, and resolves only the Unit Type
    ''' question.
    ''' </summary>
    Private Class WindowInfo_WNAE124
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts as the WindowTypes member with value 0 and stays there for a Nothing window.
        ''' </summary>
        Public iShape As WindowTypes = _
        CType(0, WindowTypes)


        <JitInPKCaching()> _
                    Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' Shape is read once, so a later change to the window's shape is not reflected here.
            iShape = oWindow.Shape

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If
            ' Fallback to the parent for Unit Type, used only when the window's own group did not
            ' supply it.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oGroup, Q2_UnitType_UnitType)
                End If
            End If
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Has only InitQuestions1 to run after InitOtherFields. The class declares no second
        ''' question initialiser.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String


    End Class

    ''' <summary>
    ''' Same Door Panel and Sidelite lookups as WindowInfo_WNAE109, but with two flag pairs declared
    ''' ahead of the methods.
    ''' </summary>
    Private Class WindowInfo_WNAE103
        Public oWindow As AWindow
        Public iPType As ProductTypes = _
        CType(0, ProductTypes)
        ''' <summary>
        ''' Field initialisers run at the start of construction, before the constructor body, so
        ''' this starts True regardless of where it is declared. Its partner starts False.
        ''' </summary>
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean


        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean


        <JitInPKCaching()> _
                    Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Local Door Panel group first. A Nothing group defers Steel Slab Style to the parent.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Not Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            ' Parent fallback for the sidelite style, used only when the local pass left it
            ' Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' The window is assigned before the initialisers, which read the field.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String


        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

    End Class

    ''' <summary>
    ''' Identical in fields and behaviour to WindowInfo_WNAE103, but a separate type.
    ''' </summary>
    Private Class WindowInfo_WNAE104
        Public oWindow As AWindow
        Public iPType As ProductTypes = _
        CType(0, ProductTypes)
        ''' <summary>
        ''' Starts True with its partner False. This class never changes them.
        ''' </summary>
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean


        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean


        <JitInPKCaching()> _
                    Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A Nothing group means Steel Slab Style can only come from the parent.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", oGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            ' The answer is snapshotted once. If no pass found the question, the answer stays
            ' Nothing.
            If Not Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If

        End Sub
        <JitInPKCaching()> _
                    Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' The sidelite lookup is independent of the Door Panel result.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", oGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Not Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If

        End Sub
        ''' <summary>
        ''' Store the window first, then the product type, then both question passes, each guarded
        ''' against a Nothing window.
        ''' </summary>
        <JitInPKCaching()> _
                    Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String


        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

    End Class

End Class
