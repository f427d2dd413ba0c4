' Defines small private snapshot classes inside GeneratedScript_BillOfMaterials. Each one is built
' from one AWindow or AGrilleApp and copies the values it needs into public fields when it is
' constructed. Each constructor stores the source object first and then calls InitOtherFields
' and/or InitQuestions1, which read that stored field, so the assignment must come first. Some
' classes copy SeriesID, ProductType or GAI; others find a named question in a named question
' group, fall back to the parent window, and keep that question's current backend answer name.
' Every initializer shown returns early on a Nothing source, leaving fields at their defaults.
Option Strict Off
Imports System
Imports WeltaRia.DataAccess
Imports WeltaRia.Interface
Imports System.Math
Imports Infragistics.Documents.Report.Text
Imports Infragistics.Documents.Report.Table
Imports Infragistics.Documents.Report.Document
Imports Infragistics.Documents.Report
Imports System.Drawing
Imports System.Enum
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Questions"

#End Region


#Region "Window and GrilleApp Info"


#Region "WindowInfo_WNAIE1032"
    Private Partial Class WindowInfo_WNAIE1032
        ''' <summary>
        ''' Stores the window before calling InitOtherFields, because that initializer works from
        ''' Me.oWindow rather than the parameter; swapping the two lines would make it see Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub


    End Class 'End WindowInfo_WNAIE1032

#End Region

#Region "WindowInfo_WNAIE1019"
    ''' <summary>
    ''' Snapshot of one window that keeps only its series ID, plus a pair of flags. The object is
    ''' built once per window, so iSeriesID holds the value read at construction and does not follow
    ''' later changes to the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE1019
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The CFNotSet_/CF_ pair starts as True and False. Nothing in this file changes either
        ''' flag, so any code that reads them sees these starting values until something else
        ''' assigns them.
        ''' </summary>
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        Public CF_GetCanGoOnRobot As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        ''' <summary>
        ''' Copies SeriesID from the stored window. It runs only from the constructor, so iSeriesID
        ''' is filled exactly once per instance.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitOtherFields()
            ' With no window, iSeriesID stays at the Integer default of 0. Callers cannot tell
            ' this apart from a window whose SeriesID really is 0.
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1019

#End Region

#Region "WindowInfo_WNAIE1017"
    ''' <summary>
    ''' Same shape as WindowInfo_WNAIE1019: the stored window, its SeriesID copied at construction,
    ''' and an untouched CFNotSet_/CF_ flag pair for GetCanGoOnRobot.
    ''' </summary>
    Private Class WindowInfo_WNAIE1017
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts True, with CF_GetCanGoOnRobot starting False, the same as in the other classes
        ''' that carry this pair.
        ''' </summary>
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        Public CF_GetCanGoOnRobot As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID

        End Sub
    End Class 'End WindowInfo_WNAIE1017

#End Region

#Region "WindowInfo_WNAIE1018"
    ''' <summary>
    ''' Another series-ID snapshot with the GetCanGoOnRobot flag pair. A Nothing window leaves
    ''' iSeriesID at 0 and the flags at True and False.
    ''' </summary>
    Private Class WindowInfo_WNAIE1018
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        Public CF_GetCanGoOnRobot As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID

        End Sub
    End Class 'End WindowInfo_WNAIE1018

#End Region

#Region "WindowInfo_WNAIE1015"
    ''' <summary>
    ''' Series-ID snapshot with the GetCanGoOnRobot flag pair, built and filled in the same order as
    ''' WindowInfo_WNAIE1019.
    ''' </summary>
    Private Class WindowInfo_WNAIE1015
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        Public CF_GetCanGoOnRobot As Boolean
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID

        End Sub
    End Class 'End WindowInfo_WNAIE1015

#End Region

#Region "WindowInfo_WNAIE1026"
    ''' <summary>
    ''' Holds only the window and its series ID, with no flag pair. Construction stores the window
    ''' and then copies SeriesID, or leaves 0 when the window is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNAIE1026
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1026

#End Region

#Region "WindowInfo_WNAIE1008"
    ''' <summary>
    ''' Plain series-ID snapshot with the same layout and null handling as WindowInfo_WNAIE1026.
    ''' </summary>
    Private Class WindowInfo_WNAIE1008
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1008

#End Region

#Region "WindowInfo_WNAIE1022"
    ''' <summary>
    ''' Plain series-ID snapshot: iSeriesID is read once from the window at construction, and is 0
    ''' when no window is given.
    ''' </summary>
    Private Class WindowInfo_WNAIE1022
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1022

#End Region

#Region "WindowInfo_WNAIE1031"
    ''' <summary>
    ''' Plain series-ID snapshot with the same initializer guard as the classes above.
    ''' </summary>
    Private Class WindowInfo_WNAIE1031
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1031

#End Region

#Region "WindowInfo_WNAIE1029 and GrilleAppInfo_WNAIE1029"

    ''' <summary>
    ''' Window half of a pair that also includes GrilleAppInfo_WNAIE1029. This half copies the
    ''' window's SeriesID, while the other half reads from an AGrilleApp instead.
    ''' </summary>
    Private Class WindowInfo_WNAIE1029
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub

    End Class 'End WindowInfo_WNAIE1029

    ''' <summary>
    ''' Snapshot of an AGrilleApp that copies its GAI value into iGAI. It follows the same
    ''' store-then-initialize order as the window classes, with ga taking the role of oWindow.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE1029
        Public ga As AGrilleApp
        Public iGAI As Integer
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            ' With no AGrilleApp, iGAI stays 0, so a missing object and a GAI of 0 look the same
            ' to a reader of this field.
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub

    End Class 'End GrilleAppInfo_WNAIE1029

#End Region

#Region "WindowInfo_WNAIE1028 and GrilleAppInfo_WNAIE1028"

    ''' <summary>
    ''' Window half of the WNAIE1028 pair. It has the same fields and initializer as
    ''' WindowInfo_WNAIE1029.
    ''' </summary>
    Private Class WindowInfo_WNAIE1028
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub

    End Class 'End WindowInfo_WNAIE1028

    ''' <summary>
    ''' Grille-app half of the WNAIE1028 pair. It stores ga, then copies GAI into iGAI, or leaves 0
    ''' when ga is Nothing.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE1028
        Public ga As AGrilleApp
        Public iGAI As Integer
        <JitInPKCaching()> Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub
    End Class 'End GrilleAppInfo_WNAIE1028

#End Region

#Region "WindowInfo_WNAIE1024"
    ''' <summary>
    ''' Plain series-ID snapshot, filled once at construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE1024
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1024

#End Region

#Region "WindowInfo_WNAIE1005"
    ''' <summary>
    ''' Plain series-ID snapshot. Its initializer returns early on a Nothing window, leaving
    ''' iSeriesID at 0.
    ''' </summary>
    Private Class WindowInfo_WNAIE1005
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1005

#End Region

#Region "WindowInfo_WNAIE1021"
    ''' <summary>
    ''' Plain series-ID snapshot with the same construction order as the other series-ID classes.
    ''' </summary>
    Private Class WindowInfo_WNAIE1021
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1021

#End Region

#Region "WindowInfo_WNAIE215"
    ''' <summary>
    ''' The only class here that uses both kinds of initializer. It copies the window's ProductType
    ''' and also resolves the Hardware Type question in the Hardware group. It also carries five
    ''' CFNotSet_/CF_ flag pairs that this file only declares.
    ''' </summary>
    Private Class WindowInfo_WNAIE215
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts as Nothing and keeps that value when no window is supplied. Otherwise
        ''' InitOtherFields overwrites it with oWindow.ProductType.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Each of these five flag pairs starts as not-set True with a False value. Nothing in this
        ''' class ever assigns them after construction.
        ''' </summary>
        Public CFNotSet_AcI621Cac As Boolean = True
        Public CF_AcI621Cac As Boolean
        Public CFNotSet_A11I670C1 As Boolean = True
        Public CF_A11I670C1 As Boolean
        Public CFNotSet_A11I670C2 As Boolean = True
        Public CF_A11I670C2 As Boolean
        Public CFNotSet_A11I670C3 As Boolean = True
        Public CF_A11I670C3 As Boolean
        Public CFNotSet_A11I670C4 As Boolean = True
        Public CF_A11I670C4 As Boolean
        ''' <summary>
        ''' Group, question and answer fields are filled in that order by InitQuestions1. Any of
        ''' them can remain Nothing if the lookup before it finds nothing.
        ''' </summary>
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The two initializers read different members of the window and do not depend on each
            ' other. Each guards against a Nothing window on its own, so their order does not
            ' matter.
            InitOtherFields()
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub
        ''' <summary>
        ''' Resolves the question in two steps. First it looks in this window's own Hardware group.
        ''' Only if that yields nothing, and the window has a parent, does it ask the parent's
        ''' FindQuestion. It then caches the current backend answer name as a string, so later reads
        ''' do not touch the question object.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' The group lookup is keyed by display text, so renaming the group or question in the
            ' window's data breaks the match. The Nothing checks that follow are then the only
            ' thing that keeps this from failing.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If
            ' The fallback runs only when the local lookup left the question empty. A question
            ' that exists on both the window and its parent is therefore always taken from the
            ' window itself.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    ' tmpQG receives the group that holds the question and is thrown away; only
                    ' the question field handed in alongside it is kept.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpQG, Q2_Hardware_HardwareType)
                End If
            End If
            ' If neither the window nor its parent has the question,
            ' QV2_Hardware_HardwareTypeAnswer stays Nothing rather than an empty string. Callers
            ' comparing it should allow for that.
            If Not Q2_Hardware_HardwareType Is Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE215

#End Region

#Region "WindowInfo_WNAIE1085"
    ''' <summary>
    ''' Plain series-ID snapshot, the last one in this file.
    ''' </summary>
    Private Class WindowInfo_WNAIE1085
        Public oWindow As AWindow
        Public iSeriesID As Integer
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

        <JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub
    End Class 'End WindowInfo_WNAIE1085

#End Region

#Region "WindowInfo_WNAIE246"
    ''' <summary>
    ''' Resolves the Mail Slot question in the Hardware group and caches its backend answer name. It
    ''' has no InitOtherFields step, so only question data is captured.
    ''' </summary>
    Private Class WindowInfo_WNAIE246
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_MailSlot As Question
        Public QV2_Hardware_MailSlotAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_MailSlot = Group1_Hardware.Questions("Mail Slot")
            End If
            ' Same fallback rule as in WindowInfo_WNAIE215: the parent is asked only when the
            ' window has a parent and the local group lookup gave no question.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_MailSlot Is Nothing Then
                    ' Hands the question field to the parent's FindQuestion; the Nothing check
                    ' after this block decides whether an answer is read at all.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", tmpQG, Q2_Hardware_MailSlot)
                End If
            End If
            If Not Q2_Hardware_MailSlot Is Nothing Then
                QV2_Hardware_MailSlotAnswer = Q2_Hardware_MailSlot.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE246

#End Region

#Region "WindowInfo_WNAIE247"
    ''' <summary>
    ''' Identical in behavior to WindowInfo_WNAIE246: it captures the Mail Slot answer from the
    ''' window or, failing that, from its parent.
    ''' </summary>
    Private Class WindowInfo_WNAIE247
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_MailSlot As Question
        Public QV2_Hardware_MailSlotAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_MailSlot = Group1_Hardware.Questions("Mail Slot")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_MailSlot Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", tmpQG, Q2_Hardware_MailSlot)
                End If
            End If
            If Not Q2_Hardware_MailSlot Is Nothing Then
                QV2_Hardware_MailSlotAnswer = Q2_Hardware_MailSlot.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE247

#End Region

#Region "WindowInfo_WNAIE245"
    ''' <summary>
    ''' Another Mail Slot snapshot. It behaves the same as WindowInfo_WNAIE246, including leaving
    ''' the answer Nothing when no question is found.
    ''' </summary>
    Private Class WindowInfo_WNAIE245
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_MailSlot As Question
        Public QV2_Hardware_MailSlotAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_MailSlot = Group1_Hardware.Questions("Mail Slot")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_MailSlot Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", tmpQG, Q2_Hardware_MailSlot)
                End If
            End If
            If Not Q2_Hardware_MailSlot Is Nothing Then
                QV2_Hardware_MailSlotAnswer = Q2_Hardware_MailSlot.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE245

#End Region

#Region "WindowInfo_WNAIE214"
    ''' <summary>
    ''' Captures the Mail Slot Panel Number question from the Hardware group. The answer is stored
    ''' as the backend name string, like the other question classes, even though the question's name
    ''' suggests a number.
    ''' </summary>
    Private Class WindowInfo_WNAIE214
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_MailSlotPanelNumber As Question
        Public QV2_Hardware_MailSlotPanelNumberAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                ' The key must match the question text exactly, including spaces. If it does not
                ' match, the parent fallback below is used instead.
                Q2_Hardware_MailSlotPanelNumber = Group1_Hardware.Questions("Mail Slot Panel Number")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_MailSlotPanelNumber Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot Panel Number", tmpQG, Q2_Hardware_MailSlotPanelNumber)
                End If
            End If
            If Not Q2_Hardware_MailSlotPanelNumber Is Nothing Then
                QV2_Hardware_MailSlotPanelNumberAnswer = Q2_Hardware_MailSlotPanelNumber.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE214

#End Region

#Region "WindowInfo_WNAIE579"
    ''' <summary>
    ''' Mail Slot snapshot built the same way as WindowInfo_WNAIE246.
    ''' </summary>
    Private Class WindowInfo_WNAIE579
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_MailSlot As Question
        Public QV2_Hardware_MailSlotAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_MailSlot = Group1_Hardware.Questions("Mail Slot")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_MailSlot Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Mail Slot", tmpQG, Q2_Hardware_MailSlot)
                End If
            End If
            If Not Q2_Hardware_MailSlot Is Nothing Then
                QV2_Hardware_MailSlotAnswer = Q2_Hardware_MailSlot.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE579

#End Region

#Region "WindowInfo_WNAIE542"
    ''' <summary>
    ''' Resolves two questions from the Unit Type group at once and caches both answers. Each
    ''' question falls back to the parent on its own, so one can come from the window and the other
    ''' from the parent.
    ''' </summary>
    Private Class WindowInfo_WNAIE542
        Public oWindow As AWindow
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_AssembledSidelite As Question
        Public QV3_UnitType_AssembledSideliteAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' If the window has no Unit Type group, both question fields stay empty here. Both are
            ' then searched on the parent, when there is one.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
                Q3_UnitType_AssembledSidelite = Group1_UnitType.Questions("Assembled Sidelite")
            End If
            ' tmpQG is shared by both FindQuestion calls below. It is only an output slot, and its
            ' value is not read afterwards.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", tmpQG, Q2_UnitType_MullingConstructionMethod)
                End If
                ' Checked separately from the first question, so a window that holds Mulling
                ' Construction Method but not Assembled Sidelite still gets the second answer from
                ' its parent.
                If Q3_UnitType_AssembledSidelite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembled Sidelite", tmpQG, Q3_UnitType_AssembledSidelite)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            ' Each answer is guarded by its own question, so a missing Assembled Sidelite does not
            ' stop the Mulling Construction Method answer from being stored.
            If Not Q3_UnitType_AssembledSidelite Is Nothing Then
                QV3_UnitType_AssembledSideliteAnswer = Q3_UnitType_AssembledSidelite.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE542

#End Region

#Region "WindowInfo_WNAIE1003"
    ''' <summary>
    ''' Hardware Type snapshot built the same way as the question part of WindowInfo_WNAIE215, but
    ''' without the product type or flag fields.
    ''' </summary>
    Private Class WindowInfo_WNAIE1003
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpQG, Q2_Hardware_HardwareType)
                End If
            End If
            If Not Q2_Hardware_HardwareType Is Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE1003

#End Region

#Region "WindowInfo_WNAIE618"
    ''' <summary>
    ''' Hardware Type snapshot, identical in behavior to WindowInfo_WNAIE1003.
    ''' </summary>
    Private Class WindowInfo_WNAIE618
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpQG, Q2_Hardware_HardwareType)
                End If
            End If
            If Not Q2_Hardware_HardwareType Is Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE618

#End Region

#Region "WindowInfo_WNAIE217"
    ''' <summary>
    ''' Hardware Type snapshot. It takes the answer from the window's own Hardware group before
    ''' trying the parent.
    ''' </summary>
    Private Class WindowInfo_WNAIE217
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpQG, Q2_Hardware_HardwareType)
                End If
            End If
            If Not Q2_Hardware_HardwareType Is Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE217

#End Region

#Region "WindowInfo_WNAIE218"
    ''' <summary>
    ''' Captures the Keyed Alike question from the Hardware group. It uses the same
    ''' local-then-parent lookup and leaves the answer Nothing when the question is not found.
    ''' </summary>
    Private Class WindowInfo_WNAIE218
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_KeyedAlike As Question
        Public QV2_Hardware_KeyedAlikeAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                ' This lookup is keyed by the text "Keyed Alike"; the same text is repeated in the
                ' parent fallback, so both must change together.
                Q2_Hardware_KeyedAlike = Group1_Hardware.Questions("Keyed Alike")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_KeyedAlike Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", tmpQG, Q2_Hardware_KeyedAlike)
                End If
            End If
            If Not Q2_Hardware_KeyedAlike Is Nothing Then
                QV2_Hardware_KeyedAlikeAnswer = Q2_Hardware_KeyedAlike.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE218

#End Region

#Region "WindowInfo_WNAIE699"
    ''' <summary>
    ''' Hardware Type snapshot, identical in behavior to WindowInfo_WNAIE1003.
    ''' </summary>
    Private Class WindowInfo_WNAIE699
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpQG, Q2_Hardware_HardwareType)
                End If
            End If
            If Not Q2_Hardware_HardwareType Is Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE699

#End Region

#Region "WindowInfo_WNAIE216"
    ''' <summary>
    ''' Hardware Type snapshot with the same fields and lookup order as the classes above.
    ''' </summary>
    Private Class WindowInfo_WNAIE216
        Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_HardwareType As Question
        Public QV2_Hardware_HardwareTypeAnswer As String
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpQG As QuestionGroup = Nothing
                If Q2_Hardware_HardwareType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpQG, Q2_Hardware_HardwareType)
                End If
            End If
            If Not Q2_Hardware_HardwareType Is Nothing Then
                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub
    End Class 'End WindowInfo_WNAIE216

#End Region

#Region "WindowInfo_WNAIE988"
    ''' <summary>
    ''' Holds only the window and one CFNotSet_/CF_ flag pair for IsThisWindowTheMainUnit. It reads
    ''' nothing from the window when constructed.
    ''' </summary>
    Private Class WindowInfo_WNAIE988
        Public oWindow As AWindow
        Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True
        Public CF_IsThisWindowTheMainUnit As Boolean
        ''' <summary>
        ''' Unlike the other constructors, this one calls no initializer, so a Nothing window is
        ''' accepted and the flags keep their starting values of True and False.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

        End Sub


    End Class 'End WindowInfo_WNAIE988

#End Region

#End Region


End Class
