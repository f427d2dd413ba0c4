' Builds small snapshot objects around a WeltaRia window or grille app for the bill-of-materials
' script, reading a few named questions or properties once, at construction, into public fields.
' The window question classes look up a question group by its display name, then a question within
' that group. If the question is still unresolved and the window has a parent, they ask the parent
' window's FindQuestion. Finally they copy the question's CurrentAnswerBackendName into a string
' field. Other classes copy SeriesID, BaseProductType as text, or GAI directly. Each constructor
' stores the window or grille app before its init methods run, because those methods read the
' stored field and exit early on Nothing, leaving defaults of Nothing or 0.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
    Partial Private Class WindowInfo_WNAIE793

        ''' <summary>
        ''' Resolves the Hardware/Lock Type question for the wrapped window and caches its current
        ''' answer. It reads only Me.oWindow, so the constructor has to assign that field before
        ''' calling it.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' With no window, every group, question and answer field keeps its default of Nothing,
            ' and the object is still built, only empty.
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' The group is looked up by its exact display name. When this yields no group, the
            ' question is not searched on this window at all and goes straight to the parent
            ' fallback below.
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions.Item("Lock Type")
            End If
            ' The parent is consulted only when one exists and only for a question that the local
            ' lookup left unresolved, so a question present on this window always wins over the
            ' parent's.
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' Scratch variable for FindQuestion's group argument. Whatever group it may
                ' receive is dropped when this block ends, so Group1_Hardware reflects only this
                ' window's own lookup, even when the question came from the parent.
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQG, Q2_Hardware_LockType)
                End If
            End If
            ' The answer is copied once as a string, so later changes to the question's answer are
            ' not seen through this field. If neither window had the question, the field stays
            ' Nothing and readers must allow for that.
            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window first and then resolves the questions. Reversing the two steps would
        ''' make InitQuestions1 see Nothing and exit, leaving every question field unset.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Hardware/Footlock question, found by the same local-then-parent lookup, with the
    ''' window, group, question and answer string exposed as public fields.
    ''' </summary>
    Private Class WindowInfo_WNAIE790
        Public oWindow As WeltaRia.AWindow

        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_Footlock As WeltaRia.Question
        Public QV2_Hardware_FootlockAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_Footlock = Group1_Hardware.Questions.Item("Footlock")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                ' The Footlock fallback runs only when the Hardware group lookup or the question
                ' lookup inside it came back empty.
                If (Q2_Hardware_Footlock Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", oQG, Q2_Hardware_Footlock)
                End If
            End If
            ' QV2_Hardware_FootlockAnswer is Nothing, not an empty string, when Footlock is found
            ' on neither this window nor its parent.
            If Not Q2_Hardware_Footlock Is Nothing Then
                QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Resolves two Frame questions from a single group lookup. Each question has its own Nothing
    ''' check, so one can be found locally while the other falls back to the parent.
    ''' </summary>
    Private Class WindowInfo_WNAIE795
        Public oWindow As WeltaRia.AWindow

        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_OtherJambExtensionWidth As WeltaRia.Question
        Public QV2_Frame_OtherJambExtensionWidthAnswer As String
        Public Q3_Frame_LumaExteriorFrameExtension As WeltaRia.Question
        Public QV3_Frame_LumaExteriorFrameExtensionAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' One group lookup serves both questions. If it yields Nothing, both questions go to
            ' the parent fallback, provided a parent exists.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_OtherJambExtensionWidth = Group1_Frame.Questions.Item("Other Jamb Extension Width")
                Q3_Frame_LumaExteriorFrameExtension = Group1_Frame.Questions.Item("Luma Exterior Frame Extension")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                ' The two fallbacks are independent. With a parent window, Other Jamb Extension
                ' Width can come from the parent while Luma Exterior Frame Extension comes from
                ' this window, or the other way round.
                If (Q2_Frame_OtherJambExtensionWidth Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oQG, Q2_Frame_OtherJambExtensionWidth)
                End If
                ' oQG is shared with the previous FindQuestion call, so this call starts with
                ' whatever that call left in it.
                If (Q3_Frame_LumaExteriorFrameExtension Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Frame", "Luma Exterior Frame Extension", oQG, Q3_Frame_LumaExteriorFrameExtension)
                End If
            End If
            If Not Q2_Frame_OtherJambExtensionWidth Is Nothing Then
                QV2_Frame_OtherJambExtensionWidthAnswer = Q2_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' Each answer is copied only for its own resolved question, so a missing question
            ' leaves just its own answer field Nothing.
            If Not Q3_Frame_LumaExteriorFrameExtension Is Nothing Then
                QV3_Frame_LumaExteriorFrameExtensionAnswer = Q3_Frame_LumaExteriorFrameExtension.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Hardware/Hardware Required question and the back-end name of its answer, resolved
    ''' on this window first and then through the parent window.
    ''' </summary>
    Private Class WindowInfo_WNAIE980
        Public oWindow As WeltaRia.AWindow

        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_HardwareRequired As WeltaRia.Question
        Public QV2_Hardware_HardwareRequiredAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_HardwareRequired = Group1_Hardware.Questions.Item("Hardware Required")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' As in the other holders, oQG exists only to satisfy FindQuestion's signature,
                ' and Group1_Hardware is not updated from it.
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_HardwareRequired Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Required", oQG, Q2_Hardware_HardwareRequired)
                End If
            End If
            If Not Q2_Hardware_HardwareRequired Is Nothing Then
                QV2_Hardware_HardwareRequiredAnswer = Q2_Hardware_HardwareRequired.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Frame/Sill Type question. It keeps both the Question reference and the answer
    ''' string taken at construction, so the two can disagree if the answer changes afterwards.
    ''' </summary>
    Private Class WindowInfo_WNAIE923
        Public oWindow As WeltaRia.AWindow

        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_SillType As WeltaRia.Question
        Public QV2_Frame_SillTypeAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' The group key is Frame, the same group read by the jamb extension, J trim and sill
            ' protector holders, but each holder does its own lookup.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Frame_SillType Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oQG, Q2_Frame_SillType)
                End If
            End If
            If Not Q2_Frame_SillType Is Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Frame question for the interior PVC J trim, whose display name contains quotation
    ''' marks.
    ''' </summary>
    Private Class WindowInfo_WNAIE797
        Public oWindow As WeltaRia.AWindow

        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_InteriorPVCJTrim34 As WeltaRia.Question
        Public QV2_Frame_InteriorPVCJTrim34Answer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                ' Doubled quotes are VB escapes, so the key is the text Interior PVC "J" Trim 3/4"
                ' with a trailing inch mark. The parent lookup repeats the identical literal, so
                ' both searches use the same text.
                Q2_Frame_InteriorPVCJTrim34 = Group1_Frame.Questions.Item("Interior PVC ""J"" Trim 3/4""")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Frame_InteriorPVCJTrim34 Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", oQG, Q2_Frame_InteriorPVCJTrim34)
                End If
            End If
            If Not Q2_Frame_InteriorPVCJTrim34 Is Nothing Then
                QV2_Frame_InteriorPVCJTrim34Answer = Q2_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds Hardware/Keyed Option on its own. The Keyed Alike holder further down resolves the
    ''' same question again, so the two objects share no state.
    ''' </summary>
    Private Class WindowInfo_WNAIE792
        Public oWindow As WeltaRia.AWindow

        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_KeyedOption As WeltaRia.Question
        Public QV2_Hardware_KeyedOptionAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_KeyedOption = Group1_Hardware.Questions.Item("Keyed Option")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_KeyedOption Is Nothing) Then
                    ' The parent is searched by group name and question name together, the same
                    ' pair used for the local lookup.
                    Call oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", oQG, Q2_Hardware_KeyedOption)
                End If
            End If
            If Not Q2_Hardware_KeyedOption Is Nothing Then
                QV2_Hardware_KeyedOptionAnswer = Q2_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Resolves Keyed Option and Keyed Alike together from the Hardware group, and also carries a
    ''' pair of Boolean fields for the Keyed Alike visibility flag.
    ''' </summary>
    Private Class WindowInfo_WNAIE981
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' Starts True, while CF_isQuestVisibleHardwareKeyedAlikewith takes the Boolean default of
        ''' False. Nothing in this class assigns either field after that.
        ''' </summary>
        Public CFNotSet_isQuestVisibleHardwareKeyedAlikewith As Boolean = True
        Public CF_isQuestVisibleHardwareKeyedAlikewith As Boolean

        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_KeyedOption As WeltaRia.Question
        Public QV2_Hardware_KeyedOptionAnswer As String
        Public Q3_Hardware_KeyedAlike As WeltaRia.Question
        Public QV3_Hardware_KeyedAlikeAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                ' Both questions come from the same group object, so a missing Hardware group
                ' leaves both unresolved locally.
                Q2_Hardware_KeyedOption = Group1_Hardware.Questions.Item("Keyed Option")
                Q3_Hardware_KeyedAlike = Group1_Hardware.Questions.Item("Keyed Alike")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_KeyedOption Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Option", oQG, Q2_Hardware_KeyedOption)
                End If
                ' Keyed Alike falls back independently of Keyed Option and reuses the same oQG
                ' variable.
                If (Q3_Hardware_KeyedAlike Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Hardware", "Keyed Alike", oQG, Q3_Hardware_KeyedAlike)
                End If
            End If
            If Not Q2_Hardware_KeyedOption Is Nothing Then
                QV2_Hardware_KeyedOptionAnswer = Q2_Hardware_KeyedOption.CurrentAnswerBackendName
            End If
            If Not Q3_Hardware_KeyedAlike Is Nothing Then
                QV3_Hardware_KeyedAlikeAnswer = Q3_Hardware_KeyedAlike.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds Hardware/Lock Type and Unit Type/Unit Type. Each group is handled by its own init
    ''' method, with its own early exit and parent fallback.
    ''' </summary>
    Private Class WindowInfo_WNAIE794
        Public oWindow As WeltaRia.AWindow

        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_LockType As WeltaRia.Question
        Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_UnitType As WeltaRia.Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = Group1_Hardware.Questions.Item("Lock Type")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_LockType Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQG, Q2_Hardware_LockType)
                End If
            End If
            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Mirrors InitQuestions1 for the Unit Type group. It sets no field that InitQuestions1
        ''' sets, so running the two in either order gives the same result.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' Group and question share the name Unit Type, so that text is both keys here and in
            ' the parent lookup.
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q4_UnitType_UnitType Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQG, Q4_UnitType_UnitType)
                End If
            End If
            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' The window is stored first and then both init methods run. Each checks oWindow
            ' itself, so a Nothing window leaves both groups and their answers unresolved.
            Me.oWindow = oWindow
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Color / Finish question for the Bellevue mobile sash exterior paint. The group key
    ''' is the literal text Color / Finish, with spaces around the slash.
    ''' </summary>
    Private Class WindowInfo_WNAIE928
        Public oWindow As WeltaRia.AWindow

        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_PaintBellevueMobileSashExterior As WeltaRia.Question
        Public QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group1_ColorFinish Is Nothing Then
                Q2_ColorFinish_PaintBellevueMobileSashExterior = Group1_ColorFinish.Questions.Item("Paint Bellevue Mobile Sash Exterior")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_ColorFinish_PaintBellevueMobileSashExterior Is Nothing) Then
                    ' The parent lookup passes the same group and question text as the local
                    ' lookup, so both searches look for the same entry.
                    Call oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Bellevue Mobile Sash Exterior", oQG, Q2_ColorFinish_PaintBellevueMobileSashExterior)
                End If
            End If
            If Not Q2_ColorFinish_PaintBellevueMobileSashExterior Is Nothing Then
                QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Q2_ColorFinish_PaintBellevueMobileSashExterior.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Grille-app counterpart of the window holders: it reads the Paint Grilles question straight
    ''' from the grille app's own question collection.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE924
        Public ga As WeltaRia.AGrilleApp

        Public Q1_ga_PaintGrilles As WeltaRia.Question
        Public QV1_ga_PaintGrillesAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If ga Is Nothing Then
                Exit Sub
            End If
            ' There is no group level and no parent fallback here. If the grille app lacks the
            ' question, both Q1_ga_PaintGrilles and its answer stay Nothing.
            Q1_ga_PaintGrilles = ga.Questions.Item("Paint Grilles")
            If Not Q1_ga_PaintGrilles Is Nothing Then
                QV1_ga_PaintGrillesAnswer = Q1_ga_PaintGrilles.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Color / Finish Paint question. Its key is just Paint, distinct from the longer
    ''' sash exterior key used by the holder above.
    ''' </summary>
    Private Class WindowInfo_WNAIE925
        Public oWindow As WeltaRia.AWindow

        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_Paint As WeltaRia.Question
        Public QV2_ColorFinish_PaintAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Not Group1_ColorFinish Is Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions.Item("Paint")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_ColorFinish_Paint Is Nothing) Then
                    ' Falls back to the parent only for Paint itself; no other Color / Finish
                    ' question is resolved here.
                    Call oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oQG, Q2_ColorFinish_Paint)
                End If
            End If
            If Not Q2_ColorFinish_Paint Is Nothing Then
                QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Screen/Screen Handle Required question and its answer, resolved on this window
    ''' first and then on the parent.
    ''' </summary>
    Private Class WindowInfo_WNAIE966
        Public oWindow As WeltaRia.AWindow

        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenHandleRequired As WeltaRia.Question
        Public QV2_Screen_ScreenHandleRequiredAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Screen = oWindow.QuestionGroups.Item("Screen")
            If Not Group1_Screen Is Nothing Then
                Q2_Screen_ScreenHandleRequired = Group1_Screen.Questions.Item("Screen Handle Required")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Screen_ScreenHandleRequired Is Nothing) Then
                    ' The Screen group is the only group this holder reads, so a parent lookup
                    ' here is the only way to find the question when this window lacks that group.
                    Call oWindow.ParentWindow.FindQuestion("Screen", "Screen Handle Required", oQG, Q2_Screen_ScreenHandleRequired)
                End If
            End If
            If Not Q2_Screen_ScreenHandleRequired Is Nothing Then
                QV2_Screen_ScreenHandleRequiredAnswer = Q2_Screen_ScreenHandleRequired.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Like the other holders, it must store the window before resolving, since
            ' InitQuestions1 reads only the field.
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Copies the grille app's GAI into iGAI at construction. With a Nothing grille app, iGAI stays
    ''' 0.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE955
        Public ga As WeltaRia.AGrilleApp

        Public iGAI As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then
                Exit Sub
            End If
            ' iGAI is an Integer copy, so it does not follow later changes to ga.GAI.
            iGAI = ga.GAI
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Holds Hardware/Security Bar plus Unit Type/Unit Type, split across two init methods in the
    ''' same way as the Lock Type and Unit Type holder.
    ''' </summary>
    Private Class WindowInfo_WNAIE791
        Public oWindow As WeltaRia.AWindow

        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_SecurityBar As WeltaRia.Question
        Public QV2_Hardware_SecurityBarAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_UnitType As WeltaRia.Question
        Public QV4_UnitType_UnitTypeAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_SecurityBar = Group1_Hardware.Questions.Item("Security Bar")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Hardware_SecurityBar Is Nothing) Then
                    ' Only Security Bar is looked up here; the Unit Type question is resolved
                    ' separately in InitQuestions2.
                    Call oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", oQG, Q2_Hardware_SecurityBar)
                End If
            End If
            If Not Q2_Hardware_SecurityBar Is Nothing Then
                QV2_Hardware_SecurityBarAnswer = Q2_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q4_UnitType_UnitType Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQG, Q4_UnitType_UnitType)
                End If
            End If
            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Security Bar is resolved first and Unit Type second, but neither step reads the
            ' other's fields.
            Call InitQuestions1()
            Call InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Holds the Frame/Sill Protector question. It is separate from the Sill Type holder, even
    ''' though both read the Frame group.
    ''' </summary>
    Private Class WindowInfo_WNAIE942
        Public oWindow As WeltaRia.AWindow

        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_SillProtector As WeltaRia.Question
        Public QV2_Frame_SillProtectorAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillProtector = Group1_Frame.Questions.Item("Sill Protector")
            End If
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup = Nothing
                If (Q2_Frame_SillProtector Is Nothing) Then
                    Call oWindow.ParentWindow.FindQuestion("Frame", "Sill Protector", oQG, Q2_Frame_SillProtector)
                End If
            End If
            If Not Q2_Frame_SillProtector Is Nothing Then
                QV2_Frame_SillProtectorAnswer = Q2_Frame_SillProtector.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Construction is the only place the question is resolved; a new holder is needed to
            ' pick up a changed answer.
            Call InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Carries only the window and an unfilled flag pair for the toplite check. Unlike the other
    ''' holders, it has no init method.
    ''' </summary>
    Private Class WindowInfo_WNAIE967
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' CFNotSet_IsToplitePresent starts True and CF_IsToplitePresent starts False, and nothing
        ''' in this class changes either one.
        ''' </summary>
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean


        ''' <summary>
        ''' Only stores the window, so construction reads nothing from it and succeeds even when
        ''' oWindow is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
    ''' <summary>
    ''' Copies the window's SeriesID into iSeriesID. A Nothing window leaves the field 0, which a
    ''' reader cannot tell apart from a series ID that really is 0.
    ''' </summary>
    Private Class WindowInfo_WNAIE804
        Public oWindow As WeltaRia.AWindow

        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' Read once at construction, so iSeriesID does not follow later changes to the
            ' window's SeriesID.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Takes the same SeriesID snapshot as the holder above, as a separate class with its own copy
    ''' of the value.
    ''' </summary>
    Private Class WindowInfo_WNAIE760
        Public oWindow As WeltaRia.AWindow

        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Stores BaseProductType as text via ToString. A Nothing window leaves sBasePType Nothing
    ''' rather than an empty string.
    ''' </summary>
    Private Class WindowInfo_WNAIE831
        Public oWindow As WeltaRia.AWindow

        Public sBasePType As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' The conversion happens at construction, so any comparison against sBasePType is a
            ' string comparison on the text produced here.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Takes the same BaseProductType text snapshot as the previous holder, filled the same way.
    ''' </summary>
    Private Class WindowInfo_WNAIE830
        Public oWindow As WeltaRia.AWindow

        Public sBasePType As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Another BaseProductType text holder; sBasePType is Nothing when built without a window.
    ''' </summary>
    Private Class WindowInfo_WNAIE739
        Public oWindow As WeltaRia.AWindow

        Public sBasePType As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Another BaseProductType text holder with the same early exit on a Nothing window.
    ''' </summary>
    Private Class WindowInfo_WNAIE743
        Public oWindow As WeltaRia.AWindow

        Public sBasePType As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Takes both SeriesID and the BaseProductType text in one init method. A Nothing window leaves
    ''' iSeriesID 0 and sBasePType Nothing.
    ''' </summary>
    Private Class WindowInfo_WNAIE744
        Public oWindow As WeltaRia.AWindow

        Public iSeriesID As Integer
        Public sBasePType As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' Both values come from the same window in one pass, so they describe the window as it
            ' was at construction.
            iSeriesID = oWindow.SeriesID
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Call InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Takes the same pair of snapshots as the previous holder, filled in the same order.
    ''' </summary>
    Private Class WindowInfo_WNAIE740
        Public oWindow As WeltaRia.AWindow

        Public iSeriesID As Integer
        Public sBasePType As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The window is assigned before InitOtherFields, which reads only the field and would
            ' otherwise exit with both values at their defaults.
            Call InitOtherFields()
        End Sub
    End Class
End Class
