' Nested holder classes snapshot values from a window or window set when they are constructed.
' Each constructor stores the object it is given and then copies the series ID into a field, in
' some classes also the base product type as an enum or as text. Some classes then resolve named
' configuration questions, first in the window's own question groups and then through its parent
' window, and keep each question's current answer backend name as a string. The copied values do
' not follow later changes to the window unless the object is rebuilt. A Nothing window leaves
' every copied field at its declared default.
Option Strict On
Option Explicit On

Imports System
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports System.Exception
Imports WeltaRia.ExternalDBInterface
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowSetInfo_WNPE442

        ''' <summary>
        ''' Copies the window set's series ID into iWSSeries; runs from the constructor just after
        ''' windowSet is assigned, so it reads the object just stored.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' A Nothing window set leaves iWSSeries at its default, so the constructor still
            ' completes without raising.
            If (windowSet Is Nothing) Then Return
            Me.iWSSeries = windowSet.SeriesID
        End Sub
        ''' <summary>
        ''' Assignment must come before InitOtherFields, which reads windowSet rather than the
        ''' parameter.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(windowSet As WeltaRia.AWindowset)
            Me.windowSet = windowSet
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Holds a window and a copy of its series ID, taken once at construction.
    ''' </summary>
    Private Class WindowInfo_WNPE443
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Stays 0 when the window passed in is Nothing, because InitOtherFields returns before
        ''' assigning it.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Reads SeriesID from the stored window; a later change to the window's series is not
        ''' reflected in iSeriesID.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Guards the SeriesID read so a Nothing window yields an object with iSeriesID = 0
            ' instead of an exception.
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Stores the window first, because InitOtherFields reads the field, not the constructor
        ''' argument.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Same shape as the class above: the window reference plus its series ID copied at
    ''' construction, 0 if the window is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNPE444
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference plus a series ID snapshot; the copy is an Integer, so it keeps the value
    ''' seen at construction.
    ''' </summary>
    Private Class WindowInfo_WNPE445
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference plus a series ID copied once by InitOtherFields during construction.
    ''' </summary>
    Private Class WindowInfo_WNPE377
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Holds the window and its series ID; a Nothing window gives iSeriesID = 0.
    ''' </summary>
    Private Class WindowInfo_WNPE392
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window plus series ID snapshot, filled by the constructor calling InitOtherFields.
    ''' </summary>
    Private Class WindowInfo_WNPE380
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and its series ID at construction time.
    ''' </summary>
    Private Class WindowInfo_WNPE393
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and copied series ID; nothing else is captured.
    ''' </summary>
    Private Class WindowInfo_WNPE394
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window plus series ID, which keeps its default of 0 when no window is given.
    ''' </summary>
    Private Class WindowInfo_WNPE439
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and series ID copied when the object is built.
    ''' </summary>
    Private Class WindowInfo_WNPE429
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the window's series ID, its base product type and the answers to the "Screen
    ''' Option" and "Screen Side" questions of the "Screen" group.
    ''' </summary>
    Private Class WindowInfo_WNPE432
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts as Undefined, so it still reads Undefined when the window is Nothing and
        ''' InitOtherFields exits early.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = WeltaRia.ProductTypes.Undefined

        ''' <summary>
        ''' Flag pair: the NotSet flag starts True and the value starts False, so a False value
        ''' alone does not show whether it was ever computed; nothing in this class assigns either.
        ''' </summary>
        Public CFNotSet_P66IAc As Boolean = True
        Public CF_P66IAc As Boolean
        ''' <summary>
        ''' Set only when the window's own question groups contain "Screen"; otherwise left Nothing
        ''' even if the questions are later found through the parent.
        ''' </summary>
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String
        Public Q3_Screen_ScreenSide As WeltaRia.Question
        Public QV3_Screen_ScreenSideAnswer As String


        ''' <summary>
        ''' Copies series ID and base product type; runs before InitQuestions1, and neither method
        ''' reads what the other writes.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
            ' Stored as the enum value; other classes here keep the same property as text instead.
            Me.iBasePType = oWindow.BaseProductType
        End Sub
        ''' <summary>
        ''' Resolves both screen questions, first from the window's own "Screen" group and then, for
        ''' any still missing, through the parent window, and finally copies their current answer
        ''' backend names.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            ' The null check below handles a lookup that yields Nothing for a window without a
            ' "Screen" group.
            Group1_Screen = oWindow.QuestionGroups.Item("Screen")
            ' Both question lookups depend on the group; without it both fields stay Nothing and
            ' the parent fallback below is the only source.
            If (Group1_Screen IsNot Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions.Item("Screen Option")
                Q3_Screen_ScreenSide = Group1_Screen.Questions.Item("Screen Side")
            End If
            ' The parent fallback runs only for a window with a parent, and only for questions the
            ' own-group lookup left Nothing.
            If (oWindow.ParentWindow IsNot Nothing) Then
                ' One group variable is passed to both FindQuestion calls below, so the second
                ' call receives whatever the first left in it.
                Dim sGName As WeltaRia.QuestionGroup = Nothing
                ' Example: own group exists but lacks "Screen Option" while holding "Screen Side";
                ' only this call runs, and the field is filled if the parent finds the question.
                If (Q2_Screen_ScreenOption Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", sGName, Q2_Screen_ScreenOption)
                ' Skipped when the window's own group already supplied "Screen Side", so the
                ' child's question wins over the parent's.
                If (Q3_Screen_ScreenSide Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", sGName, Q3_Screen_ScreenSide)
            End If
            ' The answer text stays Nothing when the question was found neither locally nor
            ' through the parent, so callers can test for Nothing to tell "no question" from an
            ' answer.
            If (Q2_Screen_ScreenOption IsNot Nothing) Then Me.QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            If (Q3_Screen_ScreenSide IsNot Nothing) Then Me.QV3_Screen_ScreenSideAnswer = Q3_Screen_ScreenSide.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Calls the two init steps in order; each checks for a Nothing window itself, so a Nothing
        ''' argument gives an object with defaults.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            ' Runs after the window field is set, because it reads oWindow and
            ' oWindow.ParentWindow rather than the argument.
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference plus series ID copied at construction.
    ''' </summary>
    Private Class WindowInfo_WNPE435
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and the answer to "Interior Frame Material" in the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNPE438
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Non-Nothing only when the window itself has a "Frame" group; the parent fallback fills
        ''' the question but not this field.
        ''' </summary>
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Looks up "Interior Frame Material" locally, falls back to the parent window when absent,
        ''' then stores the answer's backend name.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If (Group1_Frame IsNot Nothing) Then
                ' Left Nothing when the "Frame" group exists but holds no question with this name,
                ' which triggers the parent lookup below.
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions.Item("Interior Frame Material")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim sGName As WeltaRia.QuestionGroup = Nothing
                ' Example: a child window with no "Frame" group of its own gets the question from
                ' its parent, if the parent has one.
                If (Q2_Frame_InteriorFrameMaterial Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", sGName, Q2_Frame_InteriorFrameMaterial)
            End If
            ' A question found on the parent contributes the parent's current answer here.
            If (Q2_Frame_InteriorFrameMaterial IsNot Nothing) Then Me.QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and the "Complete Door" answer from the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNPE410
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_CompleteDoor As WeltaRia.Question
        Public QV2_Frame_CompleteDoorAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Same two-stage lookup for "Complete Door": own "Frame" group first, parent window
        ''' second, answer text last.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_CompleteDoor = Group1_Frame.Questions.Item("Complete Door")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim sGName As WeltaRia.QuestionGroup = Nothing
                If (Q2_Frame_CompleteDoor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", sGName, Q2_Frame_CompleteDoor)
            End If
            ' Remains Nothing if neither the window nor its parent supplied the question.
            If (Q2_Frame_CompleteDoor IsNot Nothing) Then Me.QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and the base product type as an enum.
    ''' </summary>
    Private Class WindowInfo_WNPE376
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Defaults to Undefined and keeps that value when the window is Nothing.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = WeltaRia.ProductTypes.Undefined

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
            ' Copied together with the series ID, so both reflect the same moment.
            Me.iBasePType = oWindow.BaseProductType
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and series ID snapshot.
    ''' </summary>
    Private Class WindowInfo_WNPE425
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and series ID, 0 when the window is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNPE426
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and the "Exterior Frame Material" answer from the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNPE405
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Resolves "Exterior Frame Material" locally, then through the parent window if still
        ''' missing, then keeps its answer backend name.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions.Item("Exterior Frame Material")
            End If
            ' With no parent window the question stays Nothing when the window lacks it, and so
            ' does the answer.
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim sGName As WeltaRia.QuestionGroup = Nothing
                If (Q2_Frame_ExteriorFrameMaterial Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", sGName, Q2_Frame_ExteriorFrameMaterial)
            End If
            If (Q2_Frame_ExteriorFrameMaterial IsNot Nothing) Then Me.QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and both screen answers, like the screen class above but without the
    ''' base product type or flag pair.
    ''' </summary>
    Private Class WindowInfo_WNPE413
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String
        Public Q3_Screen_ScreenSide As WeltaRia.Question
        Public QV3_Screen_ScreenSideAnswer As String


        ''' <summary>
        ''' Only the series ID is copied; this class keeps no base product type.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Finds "Screen Option" and "Screen Side" in the window's "Screen" group, fills any gaps
        ''' through the parent, then reads both answers.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Screen = oWindow.QuestionGroups.Item("Screen")
            If (Group1_Screen IsNot Nothing) Then
                Q2_Screen_ScreenOption = Group1_Screen.Questions.Item("Screen Option")
                Q3_Screen_ScreenSide = Group1_Screen.Questions.Item("Screen Side")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim sGName As WeltaRia.QuestionGroup = Nothing
                If (Q2_Screen_ScreenOption Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", sGName, Q2_Screen_ScreenOption)
                If (Q3_Screen_ScreenSide Is Nothing) Then oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", sGName, Q3_Screen_ScreenSide)
            End If
            If (Q2_Screen_ScreenOption IsNot Nothing) Then Me.QV2_Screen_ScreenOptionAnswer = Q2_Screen_ScreenOption.CurrentAnswerBackendName
            If (Q3_Screen_ScreenSide IsNot Nothing) Then Me.QV3_Screen_ScreenSideAnswer = Q3_Screen_ScreenSide.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and series ID snapshot.
    ''' </summary>
    Private Class WindowInfo_WNPE428
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and series ID copied during construction.
    ''' </summary>
    Private Class WindowInfo_WNPE430
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window and series ID plus two flag pairs whose value fields start False and whose NotSet
    ''' fields start True.
    ''' </summary>
    Private Class WindowInfo_WNPE424
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Neither flag in this pair is set by the code of this class; each starts at its declared
        ''' value.
        ''' </summary>
        Public CFNotSet_AcI631Cmo As Boolean = True
        Public CF_AcI631Cmo As Boolean
        Public CFNotSet_AcI821Cfx As Boolean = True
        Public CF_AcI821Cfx As Boolean

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and series ID snapshot.
    ''' </summary>
    Private Class WindowInfo_WNPE421
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and series ID, 0 if the window is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNPE423
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Window and series ID plus one flag pair starting as NotSet = True, value = False.
    ''' </summary>
    Private Class WindowInfo_WNPE422
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' The NotSet flag starts True so an unset value can be told apart from a computed False.
        ''' </summary>
        Public CFNotSet_AcI823Cb As Boolean = True
        Public CF_AcI823Cb As Boolean

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and the "Complete Door" answer from the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNPE407
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_CompleteDoor As WeltaRia.Question
        Public QV2_Frame_CompleteDoorAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Own "Frame" group first, parent window second; the answer text is read only from a
        ''' question that was found.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_CompleteDoor = Group1_Frame.Questions.Item("Complete Door")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim sGName As WeltaRia.QuestionGroup = Nothing
                If (Q2_Frame_CompleteDoor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", sGName, Q2_Frame_CompleteDoor)
            End If
            If (Q2_Frame_CompleteDoor IsNot Nothing) Then Me.QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and the "Complete Door" answer, using the same lookup order as the
    ''' other "Complete Door" classes.
    ''' </summary>
    Private Class WindowInfo_WNPE427
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_CompleteDoor As WeltaRia.Question
        Public QV2_Frame_CompleteDoorAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Fills the question from the parent only when the local lookup left it Nothing, then
        ''' copies the answer backend name.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If (Group1_Frame IsNot Nothing) Then
                Q2_Frame_CompleteDoor = Group1_Frame.Questions.Item("Complete Door")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim sGName As WeltaRia.QuestionGroup = Nothing
                If (Q2_Frame_CompleteDoor Is Nothing) Then oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", sGName, Q2_Frame_CompleteDoor)
            End If
            If (Q2_Frame_CompleteDoor IsNot Nothing) Then Me.QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Window reference and series ID snapshot.
    ''' </summary>
    Private Class WindowInfo_WNPE409
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and the base product type as text.
    ''' </summary>
    Private Class WindowInfo_WNPE404
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Stays Nothing, not an empty string, when the window is Nothing.
        ''' </summary>
        Public sBasePType As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
            ' Text form of the enum from ToString, so later comparisons against it are string
            ' comparisons, not enum comparisons.
            Me.sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID, the base product type as text, several flag pairs and the "Glazing
    ''' Method" answer from the "Glass" group.
    ''' </summary>
    Private Class WindowInfo_WNPE415
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public sBasePType As String
        ''' <summary>
        ''' Each flag pair below starts with NotSet = True and value = False; nothing in this class
        ''' assigns them.
        ''' </summary>
        Public CFNotSet_AcI755CMTO As Boolean = True
        Public CF_AcI755CMTO As Boolean
        Public CFNotSet_AcI773C0 As Boolean = True
        Public CF_AcI773C0 As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_AcI755CGTO As Boolean = True
        Public CF_AcI755CGTO As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public CFNotSet_AcI873Cgto As Boolean = True
        Public CF_AcI873Cgto As Boolean
        ''' <summary>
        ''' Non-Nothing only when the window's own groups contain "Glass".
        ''' </summary>
        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        Public QV2_Glass_GlazingMethodAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
            Me.sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        ''' <summary>
        ''' Resolves "Glazing Method" locally, then through the parent window, then keeps the
        ''' answer's backend name.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then Return
            Group1_Glass = oWindow.QuestionGroups.Item("Glass")
            If (Group1_Glass IsNot Nothing) Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions.Item("Glazing Method")
            End If
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim sGName As WeltaRia.QuestionGroup = Nothing
                ' The question field is handed to FindQuestion and then tested again below, so a
                ' parent hit is what makes the answer available.
                If (Q2_Glass_GlazingMethod Is Nothing) Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", sGName, Q2_Glass_GlazingMethod)
            End If
            ' Left Nothing when neither the window nor its parent has the question, or when the
            ' window is Nothing.
            If (Q2_Glass_GlazingMethod IsNot Nothing) Then Me.QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()>
        Public Sub New(oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class

    Partial Private Class WindowInfo_WNPE417
        ''' <summary>
        ''' Boolean flags that default to False; this part of the class declares them without
        ''' assigning any value.
        ''' </summary>
        Public CF_AcI776CMTO As Boolean
        Public CF_A133I755Cmto As Boolean
        Public CF_A134I755Cmto As Boolean
        Public CF_A178I755Cmto As Boolean
        Public CF_A179I755Cmto As Boolean
        Public CF_A180I755Cmto As Boolean
        Public CF_A181I755Cmto As Boolean
        Public CF_A182I755Cmto As Boolean
        Public CF_A176I755Cmto As Boolean
        Public CF_A177I755Cmto As Boolean

    End Class

End Class
