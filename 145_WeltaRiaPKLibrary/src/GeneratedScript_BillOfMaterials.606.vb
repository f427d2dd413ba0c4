' Each nested WindowInfo class wraps one AWindow and, when it is built, finds the "Door Panel"
' question group, its "Door Glass Family" question and, in most classes, its "Glass Quantity"
' question, then stores each question's current backend answer name as a string. The constructor
' stores the window and then calls InitQuestions1. That method searches the window's own groups
' first and asks the parent window's FindQuestion only for questions it has not yet found. The
' answer strings are read once in that pass, so they show the answers as they were when the object
' was built. When a lookup returns Nothing, the code treats that item as absent and leaves the
' field Nothing.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Partial Private Class WindowInfo_WNAE319

    ''' <summary>
    ''' Fills the question fields in two passes, the local group first and the parent window second,
    ''' then copies the answer names. It must run after oWindow is set, because with oWindow Nothing
    ''' it returns at once and every field keeps its default of Nothing.
    ''' </summary>
    <JitInPKCaching>
    Private Sub InitQuestions1()
      ' This guard lets a WindowInfo be built around a Nothing window without reaching the member
      ' calls below. Readers then see every question and answer field as Nothing.
      If oWindow Is Nothing Then
        Return
      End If
      ' The lookup result is stored even when it is Nothing, so Group1_DoorPanel also shows
      ' whether the window itself owns a Door Panel group.
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        ' Both question lookups happen only inside the local group. If the group exists but lacks
        ' one of the questions, that field stays Nothing here and may be filled later by the
        ' parent search.
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      ' Example: the window's Door Panel group has Door Glass Family but not Glass Quantity. The
      ' local Q2 is kept, and only Glass Quantity is searched for through the parent window.
      If oWindow.ParentWindow IsNot Nothing Then
        ' foundGroup receives the group reported by FindQuestion. It is local, so Group1_DoorPanel
        ' is not updated and keeps its local value, which may be Nothing, even when a question
        ' comes from the parent.
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          ' The field itself is passed as the last argument, so the code relies on FindQuestion
          ' writing the found question straight into Q2_DoorPanel_DoorGlassFamily. If nothing is
          ' found, the field stays Nothing.
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        ' This check does not depend on Q2, so the two questions can come from different windows,
        ' one from the local group and one from the parent.
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      ' The answer is copied only when a question was found by either route. Otherwise QV2 stays
      ' Nothing, and code reading the string must expect that.
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' The same rule applies to Glass Quantity: a missing question leaves QV3 as Nothing, not as
      ' an empty string.
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' The window must be stored before the lookups start, because InitQuestions1 reads oWindow and
    ''' treats Nothing as "nothing to resolve".
    ''' </summary>
    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      ' After this call, the answer strings hold the answers as they were at this moment. A later
      ' change to a question's answer does not reach QV2 or QV3 unless the lookups run again.
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Handles the two Door Panel questions for its own window. All fields are public, so the
  ''' enclosing class reads the resolved questions and answer names directly.
  ''' </summary>
  Private Class WindowInfo_WNAE317
    ''' <summary>
    ''' The window whose question groups are searched. The constructor sets it, and InitQuestions1
    ''' stops early when it is Nothing.
    ''' </summary>
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    ''' <summary>
    ''' Holds the Door Glass Family question from whichever window it was found in. The summary
    ''' above belongs to the group field, which holds the Door Panel group rather than this
    ''' question.
    ''' </summary>
    Public Q2_DoorPanel_DoorGlassFamily As Question
    ''' <summary>
    ''' The backend name of the Door Glass Family answer, read during construction. It is Nothing
    ''' when the question was found neither locally nor through the parent.
    ''' </summary>
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    ''' <summary>
    ''' The backend name of the Glass Quantity answer, or Nothing when neither the local group nor
    ''' the parent window provides the question.
    ''' </summary>
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    ''' <summary>
    ''' Example: the window has no Door Panel group and its parent has both questions. Group1 stays
    ''' Nothing, both questions come from FindQuestion, and both answer strings are filled.
    ''' </summary>
    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      ' With no parent window, any question missing from the local group stays Nothing, and no
      ' further search is made.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      ' The field and the parameter share a name, so Me is needed to assign the field; without it
      ' the parameter would be assigned to itself.
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Tracks only Door Glass Family. Unlike the two-question classes, it never looks up Glass
  ''' Quantity and has no QV3 field.
  ''' </summary>
  Private Class WindowInfo_WNAE227
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    ''' <summary>
    ''' Filled from CurrentAnswerBackendName only when Q2 is found, so readers should check for
    ''' Nothing before using it.
    ''' </summary>
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

    ''' <summary>
    ''' Works on a single question with a single fallback: the local Door Panel group, then the
    ''' parent window, then the stored answer name.
    ''' </summary>
    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        ' Only a Nothing result from the local lookup starts the parent search, so a question
        ' present in the window itself always takes priority over one in the parent.
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' A two-question class with the same lookup order as the others. Each instance holds its own
  ''' window and its own record of the answers.
  ''' </summary>
  Private Class WindowInfo_WNAE316
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      ' If QuestionGroups gives Nothing for "Door Panel", both local question lookups are skipped
      ' and the parent search has to supply both questions.
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      ' Q2 can hold a question from the parent window while Group1_DoorPanel holds the local group
      ' or Nothing, so the two fields do not always describe the same window.
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Two instances built for the same window each read the answers at their own construction time,
  ''' so they can differ if an answer changed in between.
  ''' </summary>
  Private Class WindowInfo_WNAE290
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      ' Example: the window's Door Panel group has both questions. Both are found locally, the
      ' parent block runs, but both If checks are False, so FindQuestion is never called.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' Reads the answer from the same Question object whether it came from this window or the
      ' parent, so the source of the question does not change how the name is taken.
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Resolves both Door Panel questions for its window and keeps the same rules on Nothing as the
  ''' other two-question classes.
  ''' </summary>
  Private Class WindowInfo_WNAE289
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      ' If a parent window exists but neither question exists anywhere, both FindQuestion calls
      ' run, and both question fields and both answer strings stay Nothing.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' Because this runs after both lookup passes, QV3 reflects the final result of the local and
      ' parent searches, not just the local one.
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Another single-question class that resolves only Door Glass Family, with the same
  ''' local-then-parent order.
  ''' </summary>
  Private Class WindowInfo_WNAE224
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
      End If
      ' The parent window is searched only when the window has one and the local group did not
      ' yield Door Glass Family.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
      End If
      ' QV2 is set only here, so a failed lookup leaves it at its default of Nothing.
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Two-question class. Its fields are filled only during construction, because the constructor is
  ''' what calls InitQuestions1.
  ''' </summary>
  Private Class WindowInfo_WNAE323
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      ' A window without a Door Panel group gives Nothing here, and the If below then skips both
      ' question lookups.
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          ' A question found in the parent keeps its own group there, which is returned through
          ' foundGroup but not stored on this object.
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Holds the Door Panel group, both questions and their answer names for its own window.
  ''' </summary>
  Private Class WindowInfo_WNAE322
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        ' The Glass Quantity lookup does not depend on the Door Glass Family result. A missing
        ' first question does not stop the second from being found locally.
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      ' A non-Nothing Q2 here means one of the two lookups succeeded, but the fields do not record
      ' which one.
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Two-question class with the same resolution order: the window's own group first, then the
  ''' parent window for anything still missing.
  ''' </summary>
  Private Class WindowInfo_WNAE321
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      ' Returning early skips the ParentWindow access below, which would otherwise be made on a
      ' Nothing window.
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          ' This runs only when Glass Quantity was absent locally, even if Door Glass Family was
          ' found in the window's own group.
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Caches both Door Panel answers as backend names at construction for the enclosing class to
  ''' read.
  ''' </summary>
  Private Class WindowInfo_WNAE296
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      ' The group name is a fixed string, so a window whose group has a different name falls
      ' through to the parent search for both questions.
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      ' Both answer reads come after all lookups, so an answer is never taken from a question that
      ' a later step could still replace.
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Two-question class whose fields stay Nothing for any question that neither its window nor the
  ''' parent window provides.
  ''' </summary>
  Private Class WindowInfo_WNAE295
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      ' foundGroup starts as Nothing on each run and is shared by both FindQuestion calls, so the
      ' second call may overwrite what the first returned.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      ' Example: Glass Quantity is found in the parent, so QV3 holds the parent question's current
      ' backend name while Group1_DoorPanel may still be Nothing.
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Resolves the same two questions for its own window, with each answer stored as a string at
  ''' construction time.
  ''' </summary>
  Private Class WindowInfo_WNAE294
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      ' Reading ParentWindow is safe only because the guard above has already ruled out a Nothing
      ' oWindow.
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    ''' <summary>
    ''' The window reference is kept, so the enclosing class can reach the window itself as well as
    ''' the resolved questions.
    ''' </summary>
    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  ''' <summary>
  ''' Two-question class. Each question is searched for separately, and each answer name is stored
  ''' only if its question was found.
  ''' </summary>
  Private Class WindowInfo_WNAE293
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    Public QV3_DoorPanel_GlassQuantityAnswer As String

    <JitInPKCaching>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
      If Group1_DoorPanel IsNot Nothing Then
        Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
        ' The question names are fixed strings. A question under a differently named entry is not
        ' found locally and is then searched for through the parent.
        Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        Dim foundGroup As QuestionGroup = Nothing
        If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", foundGroup, Q2_DoorPanel_DoorGlassFamily)
        End If
        If Q3_DoorPanel_GlassQuantity Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", foundGroup, Q3_DoorPanel_GlassQuantity)
        End If
      End If
      If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
        QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
      End If
      If Q3_DoorPanel_GlassQuantity IsNot Nothing Then
        QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
      End If
    End Sub

    <JitInPKCaching>
    Public Sub New(oWindow As AWindow)
      ' Store first, then resolve. Reversing these two lines would make InitQuestions1 see a
      ' Nothing window and leave every field empty.
      Me.oWindow = oWindow
      InitQuestions1()
    End Sub
  End Class

  Partial Private Class WindowInfo_WNAE292
    ''' <summary>
    ''' The window this object describes. The fields below hold the Door Panel group, both questions
    ''' and their answer names.
    ''' </summary>
    Public oWindow As AWindow

    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Door Glass Family
    ''' </summary>
    Public Group1_DoorPanel As QuestionGroup
    ''' <summary>
    ''' The Door Glass Family question. In the other classes, it comes from the local group or the
    ''' parent window and stays Nothing if neither has it.
    ''' </summary>
    Public Q2_DoorPanel_DoorGlassFamily As Question
    Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
    ''' <summary>
    ''' Question Group = Door Panel, Question Name = Glass Quantity
    ''' </summary>
    Public Q3_DoorPanel_GlassQuantity As Question
    ''' <summary>
    ''' The Glass Quantity answer's backend name as a string. It is Nothing until something assigns
    ''' it.
    ''' </summary>
    Public QV3_DoorPanel_GlassQuantityAnswer As String
  End Class

End Class
