' Holds small nested snapshot classes, each built around one WeltaRia.AWindow and filled in its
' constructor. Each constructor stores the window first, then runs whichever of InitOtherFields,
' InitQuestions1 and InitQuestions2 its class has. InitOtherFields copies the window's product
' type or base product type, and the InitQuestions methods resolve named questions and cache their
' current answers as plain values. A question is looked up in the window's own QuestionGroups
' first and on the parent window through FindQuestion only when that lookup found nothing. Several
' classes also carry CFNotSet_/CF_ Boolean pairs next to the window.
Option Strict Off
Option Explicit On
Imports System
Imports System.Math
Imports ZALDETIA.Language
Imports ZALDETIA.DataServices
Imports WeltaRia
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Expressions.Functions
Imports ZALDETIA.Expressions
Imports ZALDETIA.FormulaEngine


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Class Specific variables"

    Partial Private Class WindowInfo_WNAIE608

        Public iBasePType As WeltaRia.ProductTypes = 0


        ''' <summary>
        ''' These three flags start True, and this declaration has no CF_ value fields beside them.
        ''' No code in this file changes them after they are initialized.
        ''' </summary>
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CFNotSet_A11I596C4 As Boolean = True

        ''' <summary>
        ''' Resolves the Steel Sidelite Style question and caches its backend answer name. If the
        ''' question cannot be found locally or on the parent, the answer field is not assigned.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            ' Without a window there is nothing to query, so the method returns before it would
            ' use oWindow.QuestionGroups.
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            ' A missing "Sidelite Panel" group leaves the question Nothing, so the parent search
            ' below can still find it.
            If Not Group3_SidelitePanel Is Nothing Then
                Me.Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                ' As in the other classes, this one searches the parent only when the unit has a
                ' parent, its own group lacks the question, and
                ' XmlUtilityClass.CanUseClonedQuestions is false. The group returned in gn is
                ' discarded; only the question is kept.
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", gn, Me.Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            ' Only the backend answer name is cached, as a String read once at this point. Later
            ' changes to the question's answer do not show up in the cached field.
            If Not Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                Me.QV4_SidelitePanel_SteelSideliteStyleAnswer = Me.Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' oWindow must be set before the Init calls, because each of them exits at once when
            ' oWindow is Nothing.
            Me.oWindow = oWindow
            ' The order is InitOtherFields, then InitQuestions1, then InitQuestions2.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Caches the Door Panel's Steel Slab Style answer and the Sidelite Panel's Steel Sidelite
    ''' Style answer for one window. This class has no product-type field and no InitOtherFields, so
    ''' its constructor goes straight to the question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE236

        ''' <summary>
        ''' This is the window the snapshot reads from. Every Init method in this class returns
        ''' early when it is Nothing, which leaves all other fields at their defaults.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' Each Group/Q/QV triple holds three things: the group found by name, the question found
        ''' in that group or on the parent, and that question's CurrentAnswerBackendName. A QV
        ''' string stays Nothing when no question is resolved.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        ''' <summary>
        ''' Looks up Steel Slab Style in this window's Door Panel group. It falls back to the parent
        ''' window only when the local lookup produced Nothing.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Me.Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            ' Example: a window whose own Door Panel group lacks Steel Slab Style gets the
            ' parent's question if it has a parent and CanUseClonedQuestions is False. With
            ' CanUseClonedQuestions True, the question stays Nothing and so does the answer
            ' string.
            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q2_DoorPanel_SteelSlabStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", gn, Me.Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If Not Me.Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                Me.QV2_DoorPanel_SteelSlabStyleAnswer = Me.Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Uses the same lookup pattern as InitQuestions1, applied to the Sidelite Panel group and
        ''' its Steel Sidelite Style question.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Me.Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", gn, Me.Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If Not Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                Me.QV4_SidelitePanel_SteelSideliteStyleAnswer = Me.Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

            ' InitQuestions1 and InitQuestions2 write disjoint fields and read only oWindow, so
            ' swapping them gives the same results. Both must run after oWindow is assigned.
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Holds the same two question snapshots as WindowInfo_WNAIE236, plus the window's base product
    ''' type and three flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE237

        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' This stays at the ProductTypes value 0 when the window is Nothing, because
        ''' InitOtherFields exits before copying.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = 0


        ''' <summary>
        ''' Each CFNotSet_ flag starts True and each CF_ value starts False. No code in this file
        ''' assigns either of them after construction.
        ''' </summary>
        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' BaseProductType is a separate AWindow property from the ProductType read by
            ' WindowInfo_WNAIE593. The value is copied once, so a later change on the window is
            ' not reflected here.
            Me.iBasePType = oWindow.BaseProductType

        End Sub


        ''' <summary>
        ''' Uses the same Door Panel lookup as the other classes: the local group first, then the
        ''' parent window under the same conditions.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Me.Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q2_DoorPanel_SteelSlabStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", gn, Me.Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If Not Me.Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                Me.QV2_DoorPanel_SteelSlabStyleAnswer = Me.Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' This is the Sidelite Panel counterpart of InitQuestions1. It fills only the
        ''' Group3/Q4/QV4 fields.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Me.Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", gn, Me.Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If Not Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                Me.QV4_SidelitePanel_SteelSideliteStyleAnswer = Me.Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Runs the product type first, then Door Panel, then Sidelite Panel. None of the three
            ' steps reads another step's results.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Matches WindowInfo_WNAIE237 field for field, except that it records ProductType in iPType
    ''' instead of BaseProductType.
    ''' </summary>
    Private Class WindowInfo_WNAIE593

        Public oWindow As WeltaRia.AWindow

        Public iPType As WeltaRia.ProductTypes = 0


        Public CFNotSet_A11I596C2 As Boolean = True
        Public CF_A11I596C2 As Boolean
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' The enum value is copied, so if the window's product type changes later, iPType
            ' keeps the old value.
            Me.iPType = oWindow.ProductType

        End Sub


        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Me.Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q2_DoorPanel_SteelSlabStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", gn, Me.Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            ' When neither the local nor the parent lookup succeeds,
            ' QV2_DoorPanel_SteelSlabStyleAnswer remains Nothing. Readers must allow for that.
            If Not Me.Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                Me.QV2_DoorPanel_SteelSlabStyleAnswer = Me.Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Me.Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", gn, Me.Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If Not Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                Me.QV4_SidelitePanel_SteelSideliteStyleAnswer = Me.Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Holds only the window and the C3 and C4 flag pairs. The constructor does nothing except
    ''' store the window, so a Nothing window is accepted without error.
    ''' </summary>
    Private Class WindowInfo_WNAIE613

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Has the same shape as WindowInfo_WNAIE613: the window plus the C3 and C4 flag pairs, with no
    ''' lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE600

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Has the same shape again: the window with the C3 and C4 flag pairs. Construction reads
    ''' nothing from the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE605

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Holds the window plus the C3 and C4 flag pairs, each NotSet flag starting True.
    ''' </summary>
    Private Class WindowInfo_WNAIE609

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Holds the window plus the C3 and C4 flag pairs. The constructor only stores the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE591

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Holds the window plus the C3 and C4 flag pairs. No question or product type is read.
    ''' </summary>
    Private Class WindowInfo_WNAIE594

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C3 As Boolean = True
        Public CF_A11I596C3 As Boolean
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Carries only the C4 flag pair next to the window. Constructing it performs no lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE614

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Holds the window and the C4 flag pair only. CFNotSet_A11I596C4 starts True and CF_A11I596C4
    ''' starts False.
    ''' </summary>
    Private Class WindowInfo_WNAIE601

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Holds the window and the C4 flag pair. Construction does not touch the window's questions.
    ''' </summary>
    Private Class WindowInfo_WNAIE606

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Holds the window and the C4 flag pair, with nothing read at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE610

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Holds the window and the C4 flag pair. The constructor only assigns oWindow.
    ''' </summary>
    Private Class WindowInfo_WNAIE598

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Holds the window and the C4 flag pair. A Nothing window is stored as is.
    ''' </summary>
    Private Class WindowInfo_WNAIE602

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I596C4 As Boolean = True
        Public CF_A11I596C4 As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow

        End Sub

    End Class


    ''' <summary>
    ''' Caches the numeric U value answers of the Door Panel and Sidelite Panel groups, plus the
    ''' window's ProductType.
    ''' </summary>
    Private Class WindowInfo_WNAIE661

        Public oWindow As WeltaRia.AWindow

        Public iPType As WeltaRia.ProductTypes = 0

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_UvaluemetricFreeNumeric As Question
        ''' <summary>
        ''' The value -1 is kept when no question is resolved. A resolved question whose current
        ''' value is -1 gives the same field value, so -1 alone does not tell the two cases apart.
        ''' </summary>
        Public QV2_DoorPanel_UvaluemetricFloatValue As Single = -1
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric As Question
        Public QV4_SidelitePanel_SideliteUvaluemetricFloatValue As Single = -1

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iPType = oWindow.ProductType

        End Sub


        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Me.Q2_DoorPanel_UvaluemetricFreeNumeric = Group1_DoorPanel.Questions("U value metric")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q2_DoorPanel_UvaluemetricFreeNumeric Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "U value metric", gn, Me.Q2_DoorPanel_UvaluemetricFreeNumeric)
                End If
            End If

            If Not Me.Q2_DoorPanel_UvaluemetricFreeNumeric Is Nothing Then
                ' The value is stored as Single, and under Option Strict Off any wider numeric
                ' result would be narrowed here without a compile error. For example, 1.2 held as
                ' a Single widens to about 1.2000000477, so it does not equal the Double literal
                ' 1.2.
                Me.QV2_DoorPanel_UvaluemetricFloatValue = Q2_DoorPanel_UvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                ' The question name differs between the groups: "U value metric" in Door Panel,
                ' but "Sidelite U value metric" here.
                Me.Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric = Group3_SidelitePanel.Questions("Sidelite U value metric")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite U value metric", gn, Me.Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric)
                End If
            End If

            If Not Me.Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric Is Nothing Then
                ' This copies the current numeric value once at construction, and later edits to
                ' the answer are not seen.
                Me.QV4_SidelitePanel_SideliteUvaluemetricFloatValue = Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Holds the same question snapshots as WindowInfo_WNAIE593 but without the flag pairs, and
    ''' records ProductType.
    ''' </summary>
    Private Class WindowInfo_WNAIE596

        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_SteelSlabStyle As Question
        Public QV2_DoorPanel_SteelSlabStyleAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SteelSideliteStyle As Question
        Public QV4_SidelitePanel_SteelSideliteStyleAnswer As String

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copied before the question lookups run. It does not depend on them and they do not
            ' read it.
            Me.iPType = oWindow.ProductType

        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Me.Q2_DoorPanel_SteelSlabStyle = Group1_DoorPanel.Questions("Steel Slab Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q2_DoorPanel_SteelSlabStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", gn, Me.Q2_DoorPanel_SteelSlabStyle)
                End If
            End If

            If Not Me.Q2_DoorPanel_SteelSlabStyle Is Nothing Then
                Me.QV2_DoorPanel_SteelSlabStyleAnswer = Me.Q2_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Me.Q4_SidelitePanel_SteelSideliteStyle = Group3_SidelitePanel.Questions("Steel Sidelite Style")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing) Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", gn, Me.Q4_SidelitePanel_SteelSideliteStyle)
                End If
            End If

            If Not Me.Q4_SidelitePanel_SteelSideliteStyle Is Nothing Then
                Me.QV4_SidelitePanel_SteelSideliteStyleAnswer = Me.Q4_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Records the window's ProductType both as the enum value and as its text, with no question
    ''' lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE517

        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0
        Public sPType As String

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            Me.iPType = oWindow.ProductType
            ' Enum ToString yields the member name, or the numeric text when the value has no
            ' named member. For a Nothing window this line is skipped, so sPType stays Nothing
            ' while iPType stays 0.
            Me.sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class


    ''' <summary>
    ''' Caches the Frame group's Sill Extension answer and the Unit Type group's Swing Orientation
    ''' answer, with no product-type field.
    ''' </summary>
    Private Class WindowInfo_WNAIE665

        Public oWindow As WeltaRia.AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillExtension As Question
        Public QV2_Frame_SillExtensionAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_SwingOrientation As Question
        Public QV4_UnitType_SwingOrientationAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Me.Q2_Frame_SillExtension = Group1_Frame.Questions("Sill Extension")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    ' The parent is searched for Sill Extension only when the Frame lookup on this
                    ' window came back empty and cloned questions are not in use.
                    If (Me.Q2_Frame_SillExtension Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", gn, Me.Q2_Frame_SillExtension)
                End If
            End If

            If Not Me.Q2_Frame_SillExtension Is Nothing Then
                Me.QV2_Frame_SillExtensionAnswer = Me.Q2_Frame_SillExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Me.Q4_UnitType_SwingOrientation = Group3_UnitType.Questions("Swing Orientation")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    ' Swing Orientation follows the same fallback. A window without a parent
                    ' relies on its own Unit Type group alone.
                    If (Me.Q4_UnitType_SwingOrientation Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", gn, Me.Q4_UnitType_SwingOrientation)
                End If
            End If

            If Not Me.Q4_UnitType_SwingOrientation Is Nothing Then
                Me.QV4_UnitType_SwingOrientationAnswer = Me.Q4_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' There is no InitOtherFields in this class, so the constructor runs only the two
            ' question lookups.
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Identical in fields and lookups to WindowInfo_WNAIE665. Each instance resolves its questions
    ''' on its own, so two instances for the same window repeat the lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIE666

        Public oWindow As WeltaRia.AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillExtension As Question
        Public QV2_Frame_SillExtensionAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_SwingOrientation As Question
        Public QV4_UnitType_SwingOrientationAnswer As String

        <JitInPKCaching>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Me.Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Me.Q2_Frame_SillExtension = Group1_Frame.Questions("Sill Extension")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    If (Me.Q2_Frame_SillExtension Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", gn, Me.Q2_Frame_SillExtension)
                End If
            End If

            If Not Me.Q2_Frame_SillExtension Is Nothing Then
                Me.QV2_Frame_SillExtensionAnswer = Me.Q2_Frame_SillExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Me.Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Me.Q4_UnitType_SwingOrientation = Group3_UnitType.Questions("Swing Orientation")
            End If

            If Not oWindow.ParentWindow Is Nothing Then

                Dim gn As QuestionGroup = Nothing
                If Not XmlUtilityClass.CanUseClonedQuestions Then
                    ' The parent search uses the same group and question names as the local lookup
                    ' above.
                    If (Me.Q4_UnitType_SwingOrientation Is Nothing) Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", gn, Me.Q4_UnitType_SwingOrientation)
                End If
            End If

            If Not Me.Q4_UnitType_SwingOrientation Is Nothing Then
                Me.QV4_UnitType_SwingOrientationAnswer = Me.Q4_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Keeps only the window's base product type, and only as text.
    ''' </summary>
    Private Class WindowInfo_WNAIE812

        Public oWindow As WeltaRia.AWindow

        Public sBasePType As String

        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' sBasePType stays Nothing for a Nothing window. The enum-typed fields in the other
            ' classes stay at 0 instead.
            Me.sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()

        End Sub

    End Class


#End Region


End Class
