' Wraps a window in small holder classes that find the "Door Glass Family" and "Glass Quantity"
' questions of its "Door Panel" group and copy each question's CurrentAnswerBackendName into a
' string field. Creating a holder stores the window and then runs InitQuestions1 right away.
' InitQuestions1 looks in the window's own group first; for any question still Nothing, it asks
' the parent window through FindQuestion. Every result sits in that instance's public fields,
' which stay Nothing when the window, group, question or parent cannot supply one. The classes
' differ in which questions they track and in which question gets the Q2 or Q3 field name.
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAE350
        ''' <summary>
        ''' Fills WNAE350's group, question and answer fields in two stages: first from the window's
        ''' own "Door Panel" group, then from the parent window for whatever is still Nothing.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' With no window, nothing is looked up and every field keeps its default of Nothing,
            ' so a caller reading the QV fields must handle Nothing.
            If oWindow Is Nothing Then Return
            ' The group is found by its exact text. If the window has no such group, the direct
            ' lookups are skipped and both questions fall through to the parent search below.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' Both questions come from the same group object. A question the window holds
                ' itself is therefore taken ahead of any copy the parent could supply.
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' The fallback runs only when there is a parent. Example: the own group has "Door
            ' Glass Family" but not "Glass Quantity", so Q2 is set above and Q3 comes from the
            ' parent; with no parent, Q3 and its answer stay Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' oQuestionGroup only receives FindQuestion's group argument. Both lookups reuse
                ' this one variable and the method never reads it afterward, so Group1_DoorPanel
                ' is not changed by the parent search.
                Dim oQuestionGroup As QuestionGroup = Nothing
                ' Each question is checked on its own, so a question found in the window's own
                ' group is never replaced by the parent's result.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' The answer is copied once, at construction, as a plain string. If the answer changes
            ' later, this field keeps the earlier backend name; read it again from the Question
            ' object to get a later value.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' InitQuestions1 runs inside the constructor, so a holder is resolved as soon as it
        ''' exists. oWindow has to be assigned first because InitQuestions1 reads it straight away.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks the same two Door Panel questions as WNAE350: Door Glass Family is Q2 and Glass
    ''' Quantity is Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE349
        ''' <summary>
        ''' The window whose questions are resolved. It may be Nothing, in which case every other
        ''' field stays Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' The window's own "Door Panel" group, or Nothing when the window lacks it. It is never
        ''' filled from the parent, so it can be Nothing even when both questions were found through
        ''' the parent.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        ''' <summary>
        ''' The question object from the own group or, failing that, from the parent window; Nothing
        ''' if neither had it.
        ''' </summary>
        Public Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Backend name of the answer as it was at construction; Nothing when Q2 was not found.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            ' An early return here also skips the parent search, since that search goes through
            ' oWindow.ParentWindow.
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    ' FindQuestion gets the group text and question text separately, so the parent
                    ' is searched under the same "Door Panel" group name as the direct lookup.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' Checking for Nothing first keeps a missing question from throwing here; the answer
            ' field then simply stays Nothing.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Construction is the only place InitQuestions1 runs, so the fields describe the window as
        ''' it was at that moment.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Same questions, numbering and lookup order as WNAE349, with identical field names.
    ''' </summary>
    Private Class WindowInfo_WNAE348
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            ' Any window whose group text differs from "Door Panel" even slightly yields no group
            ' here, and both questions then depend on the parent search.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                ' The parent is asked only for the question the own group did not provide; the Q3
                ' check below is separate.
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' When both stages fail, QV2 stays Nothing. This is not the same as an empty answer
            ' name, so callers should check for Nothing explicitly.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family as Q2 and Glass Quantity as Q3, the same as WNAE349.
    ''' </summary>
    Private Class WindowInfo_WNAE347
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' Whatever Questions returns for this name is tested below; only a Nothing result
                ' makes the parent window get a chance.
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    ' Q3 is resolved even if the Q2 lookup above failed. One missing question does
                    ' not stop the other.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' Building the holder has no side effect beyond reading the window and the parent
        ''' questions, and the fields it fills belong to this instance alone.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family as Q2 and Glass Quantity as Q3; the fields are filled in the same
    ''' order as in WNAE349.
    ''' </summary>
    Private Class WindowInfo_WNAE346
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' The variable is local, so one holder's parent lookups leave nothing behind for
                ' another holder.
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family as Q2 and Glass Quantity as Q3, using the same two-stage lookup.
    ''' </summary>
    Private Class WindowInfo_WNAE345
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' ParentWindow is read only after oWindow has been confirmed non-Nothing above, which
            ' keeps this access from failing on a missing window.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' The two answer copies are independent: with only Glass Quantity found, QV3 is filled
            ' and QV2 stays Nothing.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family as Q2 and Glass Quantity as Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE356
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            ' The group is stored in Group1_DoorPanel before the questions are read, so the field
            ' is set whenever the window has the group, even if neither question is in it.
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family as Q2 and Glass Quantity as Q3 through the same
    ''' own-group-then-parent order.
    ''' </summary>
    Private Class WindowInfo_WNAE353
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' This answer is read after both lookups finish, so it reflects the question from
            ' whichever stage supplied it.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family as Q2 and Glass Quantity as Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE355
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' If both questions were found in the window's own group, this block makes no
            ' FindQuestion calls.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family as Q2 and Glass Quantity as Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE354
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            ' The parent is the only fallback. A question neither in this window's group nor found
            ' by the parent's FindQuestion stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family as Q2 and Glass Quantity as Q3.
    ''' </summary>
    Private Class WindowInfo_WNAE352
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        Public Q3_DoorPanel_GlassQuantity As Question
        Public QV3_DoorPanel_GlassQuantityAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q3_DoorPanel_GlassQuantity)
                End If
            End If
            ' Both answers are set once, from whichever question objects were resolved above.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_GlassQuantity Is Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks Door Glass Family alone. It has no Glass Quantity fields, so code written against the
    ''' two-question holders cannot read a Q3 field here.
    ''' </summary>
    Private Class WindowInfo_WNAE231
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Answer backend name captured at construction, or Nothing when Door Glass Family was
        ''' found neither in the window nor through its parent.
        ''' </summary>
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            ' With one question, the parent is searched at most once, and only when the own group
            ' did not supply it.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q2_DoorPanel_DoorGlassFamily)
                End If
            End If
            ' This is the holder's only answer field, so it is its only output besides the
            ' question object itself.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Tracks the same two questions with the numbering reversed: Q2 is Glass Quantity and Q3 is
    ''' Door Glass Family. Its fields therefore do not line up by name with WNAE349's.
    ''' </summary>
    Private Class WindowInfo_WNAE315
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        ''' <summary>
        ''' Holds Glass Quantity, not Door Glass Family as in the holders above.
        ''' </summary>
        Public Q2_DoorPanel_GlassQuantity As Question
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Q3_DoorPanel_DoorGlassFamily As Question
        Public QV3_DoorPanel_DoorGlassFamilyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' Glass Quantity is looked up before Door Glass Family here. The lookups are
                ' independent, so the order only decides which field holds which question.
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
                Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassQuantity Is Nothing Then
                    ' The parent is asked for Glass Quantity under the same "Door Panel" group
                    ' text as the direct lookup.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q2_DoorPanel_GlassQuantity)
                End If
                If Q3_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q3_DoorPanel_DoorGlassFamily)
                End If
            End If
            ' QV2 here carries the Glass Quantity answer; reading it as a glass family value would
            ' mix up the two questions.
            If Not Q2_DoorPanel_GlassQuantity Is Nothing Then QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
        End Sub
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Uses the WNAE315 numbering: Q2 is Glass Quantity and Q3 is Door Glass Family.
    ''' </summary>
    Private Class WindowInfo_WNAE306
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As Question
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Q3_DoorPanel_DoorGlassFamily As Question
        Public QV3_DoorPanel_DoorGlassFamilyAnswer As String
        <JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")
                Q3_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If
            ' Without a parent window, any question missing from the own group stays Nothing, as
            ' do its answer field.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing
                If Q2_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", oQuestionGroup, Q2_DoorPanel_GlassQuantity)
                End If
                If Q3_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", oQuestionGroup, Q3_DoorPanel_DoorGlassFamily)
                End If
            End If
            ' Each answer is copied only when its own question was found, so one answer can be set
            ' while the other stays Nothing.
            If Not Q2_DoorPanel_GlassQuantity Is Nothing Then QV2_DoorPanel_GlassQuantityAnswer = Q2_DoorPanel_GlassQuantity.CurrentAnswerBackendName
            If Not Q3_DoorPanel_DoorGlassFamily Is Nothing Then QV3_DoorPanel_DoorGlassFamilyAnswer = Q3_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
        End Sub
        ''' <summary>
        ''' The window is stored before InitQuestions1 runs because the lookup starts from oWindow.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class


    Partial Private Class WindowInfo_WNAE288
        ''' <summary>
        ''' WNAE288's fields follow the WNAE315 numbering: Q2 is Glass Quantity and Q3 is Door Glass
        ''' Family.
        ''' </summary>
        Public oWindow As AWindow
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassQuantity As Question
        ''' <summary>
        ''' Backend name of the Glass Quantity answer; Nothing until something assigns it.
        ''' </summary>
        Public QV2_DoorPanel_GlassQuantityAnswer As String
        Public Q3_DoorPanel_DoorGlassFamily As Question
        ''' <summary>
        ''' Backend name of the Door Glass Family answer; it is the Q3 field in this holder.
        ''' </summary>
        Public QV3_DoorPanel_DoorGlassFamilyAnswer As String
    End Class


End Class
