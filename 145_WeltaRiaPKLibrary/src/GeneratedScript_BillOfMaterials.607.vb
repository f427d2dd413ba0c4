' Nested private classes each wrap a WeltaRia.AWindow and record references to questions in its
' "Door Panel" group, plus the backend names of their current answers. Each constructor stores the
' window and then runs InitQuestions1. That method first looks the questions up in the window's
' own group, then asks the parent window's FindQuestion for any question still unresolved, and
' finally reads CurrentAnswerBackendName from the questions it found. Callers construct an
' instance and read the public fields directly. Anything not resolved stays Nothing. Two classes
' capture only the glass family question, and the other lookup classes also capture glass
' quantity.
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Windows"

	''' <summary>
	''' Wraps one window and tracks a single question, "Door Glass Family". All state is filled once
	''' by the constructor, so an instance reflects the window as it was at construction time.
	''' </summary>
	Private Class WindowInfo_WNAE229

    ''' <summary>
    ''' Must be assigned before InitQuestions1 runs, because the method's first guard reads this
    ''' field and returns early when it is Nothing.
    ''' </summary>
    Public oWindow As WeltaRia.AWindow

    ''' <summary>
    ''' Holds only the group found directly on this window. A question found through the parent
    ''' window does not update this field, so it can be Nothing while the question field is set.
    ''' </summary>
    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    ''' <summary>
    ''' Stays Nothing, not an empty string, when the window is Nothing or the question cannot be
    ''' resolved locally or through the parent. Callers should test for Nothing before comparing it.
    ''' </summary>
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      ' With no window there is nothing to search, so the group, the question and the answer
      ' fields all keep their default Nothing.
      If (Me.oWindow Is Nothing) Then Return

      ' The local group is searched first. The null check that follows lets a window without a
      ' "Door Panel" group fall through to the parent lookup instead of failing here.
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
      End If

      ' The fallback runs only when a parent window exists. It covers two cases: a missing local
      ' group, and a local group that exists but lacks the question.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          ' The question field itself is passed as the last argument, and xGroup receives whatever
          ' group the parent lookup supplies. The result is checked again below rather than
          ' assumed.
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
      End If

      ' Guards the answer read. For example, a window with no parent and no "Door Panel" group
      ' reaches this point with the question still Nothing, so the answer is left unset.
      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      ' Order matters: assigning the window first is what lets InitQuestions1 get past its guard.
      ' Swapping these two lines would leave every field Nothing.
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Performs the same single-question lookup as WindowInfo_WNAE229, with the same fields and the
	''' same fallback order. A change to the search rules has to be made in each class separately.
	''' </summary>
	Private Class WindowInfo_WNAE230

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      ' Returns before any lookup when the constructor received Nothing. An instance built this
      ' way is still valid, but all its fields are empty.
      If (Me.oWindow Is Nothing) Then Return

      ' The group name and question name are matched as literal strings, so their spelling must
      ' match what the window defines exactly.
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
      End If

      ' A found local question is never replaced by a parent's question, because the parent is
      ' consulted only while the field is still Nothing.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
      End If

      ' The answer is copied as a plain string. Later changes to the question's answer are not
      ' seen through this field, because nothing in the class reads it again after construction.
      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      ' The constructor is the only caller of the private InitQuestions1 here, so the capture
      ' happens exactly once per instance.
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Extends the single-question pattern with a second question, "Glass Quantity", taken from the
	''' same "Door Panel" group. Each question has its own reference field and answer field.
	''' </summary>
	Private Class WindowInfo_WNAE334

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Resolved independently of the glass family question, so either one can be found while the
    ''' other stays Nothing.
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    ''' <summary>
    ''' Kept as the backend name string. No numeric conversion happens here, so callers needing a
    ''' count must parse it themselves.
    ''' </summary>
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        ' Both questions come from the one local group. If the group is absent, both fields stay
        ' Nothing and both fall through to the parent lookup below.
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        ' Declared once and handed to both FindQuestion calls, so the second call receives
        ' whatever value the first call left in this variable.
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        ' Worked case: the local group has "Door Glass Family" but not "Glass Quantity", and a
        ' parent exists. Q2 keeps the local question and skips the first lookup, and only this
        ' second lookup goes to the parent.
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' Checked separately from the glass family answer, so one missing question never blocks the
      ' other answer from being recorded.
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Same two-question capture as WindowInfo_WNAE334. The group, question and answer fields
	''' follow the same numbering: 1 for the group, 2 for glass family, 3 for glass quantity.
	''' </summary>
	Private Class WindowInfo_WNAE335

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      ' An absent window yields an instance whose five fields are all Nothing. Callers cannot tell
      ' it apart from a window lacking the group except through oWindow.
      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        ' If the group exists but lacks one of these names, only that field is left Nothing for
        ' the parent fallback to try.
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        ' Local to this call and discarded afterward. The group returned by the parent is not
        ' stored in Group1_DoorPanel.
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' A quantity question found through the parent supplies the parent's current answer, since
      ' the answer is read from whichever question object was resolved.
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Captures the glass family and glass quantity questions with the same local-then-parent
	''' search as the classes above.
	''' </summary>
	Private Class WindowInfo_WNAE336

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      ' The only early exit. Every later step assumes the window is non-null, which is why
      ' ParentWindow can be read below without a further check on oWindow.
      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      ' Without a parent window, unresolved questions simply remain Nothing; no error is raised.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      ' Both answer reads happen after all lookups, so each reflects the final question reference,
      ' whether local or from the parent.
      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Another two-question capture over "Door Panel". Its fields are public and filled only during
	''' construction.
	''' </summary>
	Private Class WindowInfo_WNAE337

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      ' Guards against a Nothing window before QuestionGroups is touched.
      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      ' Example: no local "Door Panel" group but a parent exists. Both Q2 and Q3 are Nothing here,
      ' so both FindQuestion calls run in order.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' When the quantity question resolves but has no current answer, this field receives
      ' whatever CurrentAnswerBackendName returns, which may itself be Nothing.
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Holds the same five-field snapshot of "Door Panel" as the neighbouring classes, built once
	''' by its constructor.
	''' </summary>
	Private Class WindowInfo_WNAE338

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      ' Keeps InitQuestions1 harmless when constructed with Nothing, leaving every field at its
      ' default.
      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        ' Skipped when the local group already supplied "Glass Quantity", so a locally defined
        ' question always takes precedence over the parent's.
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' The window is stored before the lookups, and InitQuestions1 reads it through Me.oWindow.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Captures glass family and glass quantity from the window or, failing that, from its parent.
	''' </summary>
	Private Class WindowInfo_WNAE339

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      ' The parent search is entered once and then decides per question, so it costs nothing extra
      ' when both questions were found locally.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' Building an instance performs all lookups eagerly. Reading the fields later does not search
    ''' again.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Same two-question snapshot. The reference fields keep the question objects, and the answer
	''' fields keep string copies taken at construction.
	''' </summary>
	Private Class WindowInfo_WNAE340

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      ' Parent lookups are attempted only for questions the local group did not provide.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' Reading from the stored question rather than searching again means the answer and the
      ' question reference always come from the same object.
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Two-question capture over "Door Panel" with the standard local-first, parent-second order.
	''' </summary>
	Private Class WindowInfo_WNAE341

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        ' The Questions lookup is given the exact display names. A name mismatch here sends the
        ' question to the parent search instead.
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' Left unset when "Glass Quantity" was not found anywhere, independent of whether glass
      ' family was found.
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Captures the same pair of questions and their answer backend names as the classes above.
	''' </summary>
	Private Class WindowInfo_WNAE343

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      ' Example: a parent exists and both questions were found locally. Both inner checks fail, so
      ' FindQuestion is never called.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' Each new instance repeats the full lookup. Nothing is shared between instances built for
    ''' different windows.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Two-question snapshot of "Door Panel", filled once when the instance is created.
	''' </summary>
	Private Class WindowInfo_WNAE344

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      ' If the parent also lacks the questions, the fields stay Nothing and the answer reads below
      ' are skipped.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' The window reference is kept after construction, even though no code in the class uses it
    ''' again beyond InitQuestions1.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	''' <summary>
	''' Same glass family and glass quantity capture, with the local group searched before the
	''' parent window.
	''' </summary>
	Private Class WindowInfo_WNAE291

    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      ' The fallback does not overwrite Group1_DoorPanel, so that field shows only whether this
      ' window has its own "Door Panel" group.
      If (oWindow.ParentWindow IsNot Nothing) Then
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      ' Each answer depends only on its own question being resolved, so the two reads can succeed
      ' or fail independently.
      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	Partial Private Class WindowInfo_WNAE292

    ''' <summary>
    ''' Fills the same five fields as the full two-question classes, using the same
    ''' local-then-parent search and the same early return when no window is set.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub InitQuestions1()

      If (Me.oWindow Is Nothing) Then Return

      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If (Group1_DoorPanel IsNot Nothing) Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If

      If (oWindow.ParentWindow IsNot Nothing) Then
        ' Reused for both parent lookups within this single call.
        Dim xGroup As WeltaRia.QuestionGroup = Nothing
        If (Q2_DoorPanel_DoorGlassFamily Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", xGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If (Q3_DoorPanel_GlassQuantity Is Nothing) Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", xGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If

      If (Q2_DoorPanel_DoorGlassFamily IsNot Nothing) Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If (Q3_DoorPanel_GlassQuantity IsNot Nothing) Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If

    End Sub


    ''' <summary>
    ''' The window is assigned before InitQuestions1 runs, so its guard sees the real window rather
    ''' than the default Nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub


  End Class
	Partial Private Class WindowInfo_WNAE350

    ''' <summary>
    ''' Declares the window, the group, two question references and their answer strings, matching
    ''' the layout used by the lookup classes above. No code in this block assigns them, so they
    ''' hold Nothing until something sets them.
    ''' </summary>
    Public oWindow As WeltaRia.AWindow

    Public Group1_DoorPanel As WeltaRia.QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    Public Q3_DoorPanel_GlassQuantity As WeltaRia.Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

  End Class
#End Region

End Class
