' Defines per-window cache holders nested in the bill-of-materials script class, each wrapping one
' WeltaRia.AWindow in its oWindow field. Most holders carry pairs of CFNotSet_/CF_ Boolean fields,
' where the NotSet half starts True to mark the cached value as not yet worked out. Several
' holders also read the window's product type or base product type when constructed. They then
' resolve the 'Door Panel'/'Steel Slab Style' and 'Sidelite Panel'/'Steel Sidelite Style'
' questions, looking first in the window's own question groups and then through its parent window,
' and keep each question's current backend answer name as a plain string. Their constructors run
' InitOtherFields and then the InitQuestions methods, and each step returns early when the window
' is Nothing, which leaves its fields at their defaults.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports WeltaRia
Imports VB = Microsoft.VisualBasic
Imports WeltaRia.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "WindowInfo Classes"
    ''' <summary>
    ''' Holds one window and a cached yes/no answer about whether that window is the main unit. The
    ''' constructor only stores the window and computes nothing, so the flag pair stays in its
    ''' initial state until other code writes to it.
    ''' </summary>
    Private Class WindowInfo_WNAIE987
        ''' <summary>
        ''' The window this holder describes; it can be Nothing, because the constructor stores the
        ''' argument without checking it.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Stores the given window as is. No lookups happen here, unlike the holders below, which
        ''' read the product type and questions during construction.
        ''' </summary>
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
        ''' <summary>
        ''' Starts True to mark the main-unit answer as not yet worked out.
        ''' CF_IsThisWindowTheMainUnit defaults to False, so only this flag can tell an unset value
        ''' apart from a real False result.
        ''' </summary>
        Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True
        ''' <summary>
        ''' Cached main-unit answer; it is meaningful only once the companion NotSet flag has been
        ''' cleared.
        ''' </summary>
        Public CF_IsThisWindowTheMainUnit As Boolean
    End Class
    ''' <summary>
    ''' Same shape as WindowInfo_WNAIE987: a window reference and one main-unit flag pair, with
    ''' nothing computed at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE985
        Public oWindow As WeltaRia.AWindow
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True
        Public CF_IsThisWindowTheMainUnit As Boolean
    End Class
    ''' <summary>
    ''' A third holder with the same window-plus-main-unit layout; as a separate type, its cached
    ''' flag is kept apart from the other two.
    ''' </summary>
    Private Class WindowInfo_WNAIE986
        Public oWindow As WeltaRia.AWindow
        <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True
        Public CF_IsThisWindowTheMainUnit As Boolean
    End Class
    ''' <summary>
    ''' At construction, captures the window's ProductType and the current answers to the steel slab
    ''' style and steel sidelite style questions, keeping them as plain fields next to four cached
    ''' condition flags.
    ''' </summary>
    Private Class WindowInfo_WNAIE611
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Stays at the default ProductTypes value when oWindow is Nothing, because InitOtherFields
        ''' returns before assigning it.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Four NotSet/value pairs for cached conditions C1 to C4. Every NotSet flag starts True
        ''' and every CF value starts False, so a reader must test the NotSet half before trusting
        ''' the value.
        ''' </summary>
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        ''' <summary>
        ''' Copies the window's ProductType into iPType. The guard lets a holder built for a Nothing
        ''' window still finish construction.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub
        ''' <summary>
        ''' Door Panel group, its Steel Slab Style question and that question's backend answer name;
        ''' all three stay Nothing when the lookups fail.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        ''' <summary>
        ''' Resolves the slab style question in three steps. It looks in this window's own 'Door
        ''' Panel' group, falls back to a search through the parent window if that found nothing,
        ''' and reads the answer only if either route found a question.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group result is checked before use, so a window without a 'Door Panel' group
            ' leaves the question unresolved here and passes the work to the parent search.
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
            End If
            ' The parent search runs only when a parent exists and the local lookup came up empty.
            ' A top-level window without the question ends with its answer left Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    ' The question field itself is passed to FindQuestion so the search can write
                    ' its result into it. The local questionGroup only receives the group found
                    ' with it and goes out of scope when the method ends.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            ' Example: if the local group lacks the question but the parent has it, FindQuestion
            ' sets the field and this step still records its CurrentAnswerBackendName. If neither
            ' has it, QV2 remains Nothing.
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Sidelite Panel counterparts of the door panel fields, filled by InitQuestions2 with the
        ''' same local-then-parent lookup.
        ''' </summary>
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        ''' <summary>
        ''' Mirrors InitQuestions1 for the 'Sidelite Panel' group and its 'Steel Sidelite Style'
        ''' question. It reads no field that InitQuestions1 sets, so the two lookups do not depend
        ''' on each other.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    ' Reached only when the sidelite question is missing from this window's own
                    ' groups and a parent window exists.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", questionGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window before calling the Init methods. Each of those methods reads oWindow
        ''' and would return at once, leaving every field at its default, if it ran before this
        ''' assignment.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Field-for-field copy of WindowInfo_WNAIE611: ProductType plus the door and sidelite style
    ''' answers, with its own C1 to C4 flag pairs kept separate from the other holders.
    ''' </summary>
    Private Class WindowInfo_WNAIE597
        Public oWindow As WeltaRia.AWindow
        Public iPType As ProductTypes = Nothing
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' Same guard as the other holders: a Nothing window leaves iPType at its default.
            iPType = oWindow.ProductType
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", questionGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Same construction order as WindowInfo_WNAIE611; the Init methods can see the window only
        ''' after the assignment.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the same two answers as WindowInfo_WNAIE611 but resolves the sidelite question
    ''' first, so the numbered names are swapped. Here Q2/QV2 hold Steel Sidelite Style and Q4/QV4
    ''' hold Steel Slab Style.
    ''' </summary>
    Private Class WindowInfo_WNAIE603
        Public oWindow As WeltaRia.AWindow
        Public iPType As ProductTypes = Nothing
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub
        ''' <summary>
        ''' In this holder, Group1/Q2/QV2 refer to the sidelite panel, not the door panel. Code that
        ''' reads these fields must use this holder's own names rather than assume its numbering
        ''' matches the other holders.
        ''' </summary>
        Public Group1_SidelitePanel As QuestionGroup
        Public Q2_SidelitePanel_SteelSideliteStyle As Question
        Public QV2_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group1_SidelitePanel IsNot Nothing Then
                Q2_SidelitePanel_SteelSideliteStyle = Group1_SidelitePanel.Questions.Item("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q2_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", questionGroup, Q2_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            ' QV2 here is the sidelite style answer, recorded only once the question was found
            ' locally or through the parent.
            If Q2_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV2_SidelitePanel_SteelSideliteStyleAnswer = Q2_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Door Panel fields, numbered 3 and 4 because this lookup is the second one in this
        ''' holder.
        ''' </summary>
        Public Group3_DoorPanel As QuestionGroup
        Public Q4_DoorPanel_SteelSlabStyle As Question
        Public QV4_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group3_DoorPanel IsNot Nothing Then
                Q4_DoorPanel_SteelSlabStyle = Group3_DoorPanel.Questions.Item("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Q4_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Q4_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV4_DoorPanel_SteelSlabStyleAnswer = Q4_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Runs the sidelite lookup (InitQuestions1) before the door panel lookup (InitQuestions2).
        ''' Neither lookup reads the other's fields, so swapping the two calls would not change the
        ''' captured values.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Like WindowInfo_WNAIE611, but it captures BaseProductType into iBasePType instead of
    ''' ProductType; the question fields and flag pairs are laid out the same way.
    ''' </summary>
    Private Class WindowInfo_WNAIE607
        Public oWindow As WeltaRia.AWindow
        Public iBasePType As ProductTypes = Nothing
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' The source is BaseProductType, not ProductType as in WindowInfo_WNAIE611, although
            ' both are stored as ProductTypes.
            iBasePType = oWindow.BaseProductType
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    ' Parent fallback for the slab style question; the answer read below runs
                    ' whether or not this call found anything, and the check there decides.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", questionGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Assigns the window first so InitOtherFields can read its base product type, then
        ''' resolves the door and sidelite questions in that order.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Another BaseProductType holder, laid out exactly like WindowInfo_WNAIE607 but with its own
    ''' independent cache flags.
    ''' </summary>
    Private Class WindowInfo_WNAIE228
        Public oWindow As WeltaRia.AWindow
        Public iBasePType As ProductTypes = Nothing
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' A Nothing window leaves iBasePType at the default ProductTypes value.
            iBasePType = oWindow.BaseProductType
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", questionGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' ProductType holder that resolves the door panel first and the sidelite panel second,
    ''' matching WindowInfo_WNAIE611 and WindowInfo_WNAIE597.
    ''' </summary>
    Private Class WindowInfo_WNAIE238
        Public oWindow As WeltaRia.AWindow
        Public iPType As ProductTypes = Nothing
        Public CFNotSet_A11I596C1 As Boolean = True
        Public CF_A11I596C1 As Boolean
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", questionGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                ' The sidelite answer stays Nothing when neither this window nor its parent search
                ' produced the question.
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Same three-step construction as the other ProductType holders.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Flag-only holder. It stores the window and keeps cache pairs for C2 to C4, with no C1 pair,
    ''' and does no work beyond storing the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE612
        Public oWindow As WeltaRia.AWindow
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
        ''' <summary>
        ''' As elsewhere, each NotSet flag starts True and each value starts False until a result is
        ''' cached.
        ''' </summary>
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
    End Class
    ''' <summary>
    ''' Same flag-only layout as WindowInfo_WNAIE612: pairs for C2 to C4 and no question or
    ''' product-type fields.
    ''' </summary>
    Private Class WindowInfo_WNAIE599
        Public oWindow As WeltaRia.AWindow
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
    End Class
    ''' <summary>
    ''' Captures ProductType and both style answers like WindowInfo_WNAIE611, but its cache covers
    ''' only C2 to C4; it has no C1 pair to set or read.
    ''' </summary>
    Private Class WindowInfo_WNAIE604
        Public oWindow As WeltaRia.AWindow
        Public iPType As ProductTypes = Nothing
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
        End Sub
        ''' <summary>
        ''' Door panel fields, numbered as in WindowInfo_WNAIE611, where 2 is the slab style
        ''' question and 4 the sidelite style question.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions.Item("Steel Sidelite Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                ' Parent search for the sidelite question, run only after the local 'Sidelite
                ' Panel' lookup failed.
                If Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", questionGroup, Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If
            If Q4_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                QV4_SidelitePanel_SteelSideliteStyleAnswer = Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window, then reads its product type, the door panel answer and the sidelite
        ''' answer, in that order.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIE608
        ''' <summary>
        ''' Keeps the window, the door and sidelite question fields, and CF values for C2 to C4,
        ''' each value starting False.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public CF_A11I596C2 As Boolean
        Public CF_A11I596C3 As Boolean
        Public CF_A11I596C4 As Boolean
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' Writes iBasePType from BaseProductType after the same Nothing guard used by the
            ' other holders.
            iBasePType = oWindow.BaseProductType
        End Sub
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        ''' <summary>
        ''' Same local-then-parent slab style lookup as in the other holders; a failed search leaves
        ''' QV2 Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions.Item("Steel Slab Style")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim questionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", questionGroup, Q2_DoorPanel_SteelSlabStyle)
                End If
            End If
            If Q2_DoorPanel_SteelSlabStyle IsNot Nothing Then
                QV2_DoorPanel_SteelSlabStyleAnswer = Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Sidelite Panel group, question and answer fields, numbered like WindowInfo_WNAIE607,
        ''' where Group3/Q4/QV4 belong to the sidelite panel.
        ''' </summary>
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String
    End Class
#End Region
End Class
