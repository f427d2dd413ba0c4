Option Strict Off

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Window Information "


    Partial Private Class WindowInfo_WNAE253

        ' Define question group for Sidelite Panel

        ' Define question Sidelite Glass Family for group Sidelite Panel

        ' Define question Sidelite Glass Quantity for group Sidelite Panel


        ' Define question group for Unit Type

        ' Define question Unit Type for group Unit Type


        ''' <summary>
        ''' Loads the Sidelite Panel group and its two questions, falls back to the parent window
        ''' for each missing question, then reads their backend answer names.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()

            ' With no window every group, question and answer field stays Nothing, and the
            ' constructor still returns normally.
            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Sidelite Panel

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")

            ' Load question Sidelite Glass Family

            If Group1_SidelitePanel IsNot Nothing Then Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")

            ' Load question Sidelite Glass Quantity

            If Group1_SidelitePanel IsNot Nothing Then Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")


            ' Without a parent, any question missing from this window stays Nothing, and so does
            ' its answer.
            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    ' Fallback runs only when this window has no such question, either because the
                    ' group is missing or because the group lacks it. The question found then
                    ' belongs to the parent, so the answer read below is the parent's.
                    ' FindQuestion fills tmpGroup, not Group1_SidelitePanel, so
                    ' Group1_SidelitePanel can stay Nothing while Q2 is set; test the question,
                    ' not the group, before reading an answer.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpGroup, Q2_SidelitePanel_SideliteGlassFamily)
                End If

                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                    ' tmpGroup is shared with the call above and may be overwritten; nothing reads
                    ' it afterwards, so it only fills the group argument.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", tmpGroup, Q3_SidelitePanel_SideliteGlassQuantity)
                End If

            End If

            ' This must stay after the parent fallback, or answers supplied by the parent would be
            ' lost. The answer is read once here, so later changes to the question are not seen
            ' until a new instance is built. When no question was found the field stays Nothing,
            ' not an empty string, so callers must handle Nothing.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' Loads the Unit Type question with the same per-question parent fallback as
        ''' InitQuestions1.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    ' Group and question are both named "Unit Type"; the group name is the first
                    ' argument.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            ' Same ordering rule as in InitQuestions1: read after the fallback, and left Nothing
            ' when the question was not found.
            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            ' oWindow must be assigned before the Init calls, since both read it and exit early on
            ' Nothing. The two calls fill disjoint fields, so their order does not matter.
            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same layout and lookup rules as WindowInfo_WNAE253: Sidelite Panel glass family and quantity
    ''' plus Unit Type, with per-question fallback to the parent window.
    ''' </summary>
    Private Class WindowInfo_WNAE254

        Public oWindow As AWindow

        ' Define question group for Sidelite Panel

        Public Group1_SidelitePanel As QuestionGroup

        ' Define question Sidelite Glass Family for group Sidelite Panel

        Public Q2_SidelitePanel_SideliteGlassFamily As Question

        Public QV2_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' Define question Sidelite Glass Quantity for group Sidelite Panel

        Public Q3_SidelitePanel_SideliteGlassQuantity As Question

        Public QV3_SidelitePanel_SideliteGlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Sidelite Panel

            Group1_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")

            ' Load question Sidelite Glass Family

            If Group1_SidelitePanel IsNot Nothing Then Q2_SidelitePanel_SideliteGlassFamily = Group1_SidelitePanel.Questions("Sidelite Glass Family")

            ' Load question Sidelite Glass Quantity

            If Group1_SidelitePanel IsNot Nothing Then Q3_SidelitePanel_SideliteGlassQuantity = Group1_SidelitePanel.Questions("Sidelite Glass Quantity")


            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    ' As in WindowInfo_WNAE253, the parent's question fills in only when this
                    ' window lacks it, and Group1_SidelitePanel is not updated.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpGroup, Q2_SidelitePanel_SideliteGlassFamily)
                End If

                If Q3_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Quantity", tmpGroup, Q3_SidelitePanel_SideliteGlassQuantity)
                End If

            End If

            ' Read after the fallback; the answer stays Nothing for a question found on neither
            ' window.
            If Q2_SidelitePanel_SideliteGlassFamily IsNot Nothing Then QV2_SidelitePanel_SideliteGlassFamilyAnswer = Q2_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

            If Q3_SidelitePanel_SideliteGlassQuantity IsNot Nothing Then QV3_SidelitePanel_SideliteGlassQuantityAnswer = Q3_SidelitePanel_SideliteGlassQuantity.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' oWindow is set first because both Init methods exit early when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel variant with the same lookup and fallback rules as the sidelite classes, but the
    ''' questions are Door Glass Family and Glass Quantity.
    ''' </summary>
    Private Class WindowInfo_WNAE255

        Public oWindow As AWindow

        ' Define question group for Door Panel

        Public Group1_DoorPanel As QuestionGroup

        ' Define question Door Glass Family for group Door Panel

        Public Q2_DoorPanel_DoorGlassFamily As Question

        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' Define question Glass Quantity for group Door Panel

        Public Q3_DoorPanel_GlassQuantity As Question

        Public QV3_DoorPanel_GlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


        ''' <summary>
        ''' Loads the Door Panel group and its two questions, falls back to the parent window for
        ''' each missing question, then reads their backend answer names.
        ''' </summary>
        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Door Panel

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")

            ' Load question Door Glass Family

            If Group1_DoorPanel IsNot Nothing Then Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")

            ' Load question Glass Quantity

            If Group1_DoorPanel IsNot Nothing Then Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")


            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    ' Group1_DoorPanel is not updated by this fallback, so it can be Nothing while
                    ' Q2_DoorPanel_DoorGlassFamily is set from the parent.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If

                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    ' The quantity question here is named "Glass Quantity" with no "Door" prefix,
                    ' unlike "Sidelite Glass Quantity"; the name must match the questionnaire
                    ' exactly, both in the group lookup and in this fallback.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If

            End If

            ' Read after the fallback; both answer fields stay Nothing for a question found on
            ' neither window.
            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        ''' <summary>
        ''' oWindow is set first because both Init methods exit early when it is Nothing.
        ''' </summary>
        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel reader with the same questions, lookup names and parent fallback as
    ''' WindowInfo_WNAE255.
    ''' </summary>
    Private Class WindowInfo_WNAE256

        Public oWindow As AWindow

        ' Define question group for Door Panel

        Public Group1_DoorPanel As QuestionGroup

        ' Define question Door Glass Family for group Door Panel

        Public Q2_DoorPanel_DoorGlassFamily As Question

        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' Define question Glass Quantity for group Door Panel

        Public Q3_DoorPanel_GlassQuantity As Question

        Public QV3_DoorPanel_GlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Door Panel

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")

            ' Load question Door Glass Family

            If Group1_DoorPanel IsNot Nothing Then Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")

            ' Load question Glass Quantity

            If Group1_DoorPanel IsNot Nothing Then Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")


            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If

                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If

            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel reader with the same questions, lookup names and parent fallback as
    ''' WindowInfo_WNAE255.
    ''' </summary>
    Private Class WindowInfo_WNAE245

        Public oWindow As AWindow

        ' Define question group for Door Panel

        Public Group1_DoorPanel As QuestionGroup

        ' Define question Door Glass Family for group Door Panel

        Public Q2_DoorPanel_DoorGlassFamily As Question

        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' Define question Glass Quantity for group Door Panel

        Public Q3_DoorPanel_GlassQuantity As Question

        Public QV3_DoorPanel_GlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Door Panel

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")

            ' Load question Door Glass Family

            If Group1_DoorPanel IsNot Nothing Then Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")

            ' Load question Glass Quantity

            If Group1_DoorPanel IsNot Nothing Then Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")


            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If

                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If

            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel reader with the same questions, lookup names and parent fallback as
    ''' WindowInfo_WNAE255.
    ''' </summary>
    Private Class WindowInfo_WNAE246

        Public oWindow As AWindow

        ' Define question group for Door Panel

        Public Group1_DoorPanel As QuestionGroup

        ' Define question Door Glass Family for group Door Panel

        Public Q2_DoorPanel_DoorGlassFamily As Question

        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' Define question Glass Quantity for group Door Panel

        Public Q3_DoorPanel_GlassQuantity As Question

        Public QV3_DoorPanel_GlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Door Panel

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")

            ' Load question Door Glass Family

            If Group1_DoorPanel IsNot Nothing Then Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")

            ' Load question Glass Quantity

            If Group1_DoorPanel IsNot Nothing Then Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")


            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If

                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If

            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel reader with the same questions, lookup names and parent fallback as
    ''' WindowInfo_WNAE255.
    ''' </summary>
    Private Class WindowInfo_WNAE247

        Public oWindow As AWindow

        ' Define question group for Door Panel

        Public Group1_DoorPanel As QuestionGroup

        ' Define question Door Glass Family for group Door Panel

        Public Q2_DoorPanel_DoorGlassFamily As Question

        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' Define question Glass Quantity for group Door Panel

        Public Q3_DoorPanel_GlassQuantity As Question

        Public QV3_DoorPanel_GlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Door Panel

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")

            ' Load question Door Glass Family

            If Group1_DoorPanel IsNot Nothing Then Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")

            ' Load question Glass Quantity

            If Group1_DoorPanel IsNot Nothing Then Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")


            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If

                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If

            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel reader with the same questions, lookup names and parent fallback as
    ''' WindowInfo_WNAE255.
    ''' </summary>
    Private Class WindowInfo_WNAE248

        Public oWindow As AWindow

        ' Define question group for Door Panel

        Public Group1_DoorPanel As QuestionGroup

        ' Define question Door Glass Family for group Door Panel

        Public Q2_DoorPanel_DoorGlassFamily As Question

        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' Define question Glass Quantity for group Door Panel

        Public Q3_DoorPanel_GlassQuantity As Question

        Public QV3_DoorPanel_GlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Door Panel

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")

            ' Load question Door Glass Family

            If Group1_DoorPanel IsNot Nothing Then Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")

            ' Load question Glass Quantity

            If Group1_DoorPanel IsNot Nothing Then Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")


            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If

                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If

            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Door Panel reader with the same questions, lookup names and parent fallback as
    ''' WindowInfo_WNAE255.
    ''' </summary>
    Private Class WindowInfo_WNAE249

        Public oWindow As AWindow

        ' Define question group for Door Panel

        Public Group1_DoorPanel As QuestionGroup

        ' Define question Door Glass Family for group Door Panel

        Public Q2_DoorPanel_DoorGlassFamily As Question

        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' Define question Glass Quantity for group Door Panel

        Public Q3_DoorPanel_GlassQuantity As Question

        Public QV3_DoorPanel_GlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()> Private Sub InitQuestions1()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Door Panel

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")

            ' Load question Door Glass Family

            If Group1_DoorPanel IsNot Nothing Then Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")

            ' Load question Glass Quantity

            If Group1_DoorPanel IsNot Nothing Then Q3_DoorPanel_GlassQuantity = Group1_DoorPanel.Questions("Glass Quantity")


            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpGroup, Q2_DoorPanel_DoorGlassFamily)
                End If

                If Q3_DoorPanel_GlassQuantity Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Quantity", tmpGroup, Q3_DoorPanel_GlassQuantity)
                End If

            End If

            If Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

            If Q3_DoorPanel_GlassQuantity IsNot Nothing Then QV3_DoorPanel_GlassQuantityAnswer = Q3_DoorPanel_GlassQuantity.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Private Sub InitQuestions2()

            If oWindow Is Nothing Then
                Exit Sub
            End If


            ' Load question group Unit Type

            Group4_UnitType = oWindow.QuestionGroups("Unit Type")

            ' Load question Unit Type

            If Group4_UnitType IsNot Nothing Then Q5_UnitType_UnitType = Group4_UnitType.Questions("Unit Type")

            If oWindow.ParentWindow IsNot Nothing Then

                Dim tmpGroup As QuestionGroup = Nothing

                If Q5_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q5_UnitType_UnitType)
                End If

            End If

            If Q5_UnitType_UnitType IsNot Nothing Then QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAE250

        ''' <summary>
        ''' Declares the same Door Panel and Unit Type fields as WindowInfo_WNAE255; each field
        ''' starts as Nothing until assigned, so readers must handle Nothing.
        ''' </summary>
        Public oWindow As AWindow

        ' Define question group for Door Panel

        Public Group1_DoorPanel As QuestionGroup

        ' Define question Door Glass Family for group Door Panel

        Public Q2_DoorPanel_DoorGlassFamily As Question

        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' Define question Glass Quantity for group Door Panel

        Public Q3_DoorPanel_GlassQuantity As Question

        Public QV3_DoorPanel_GlassQuantityAnswer As String


        ' Define question group for Unit Type

        Public Group4_UnitType As QuestionGroup

        ' Define question Unit Type for group Unit Type

        Public Q5_UnitType_UnitType As Question

        Public QV5_UnitType_UnitTypeAnswer As String


    End Class


#End Region

End Class
