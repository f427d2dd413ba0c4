' Captures, for one window at a time, a snapshot of selected question answers and window
' properties for the bill-of-materials script, using small private holder classes nested in this
' partial class. Each holder's constructor stores the AWindow first and then runs its init
' methods. InitOtherFields, where present, copies product type, configuration or series ID from
' the window. InitQuestions1 looks questions up by group and question name, searches the parent
' window for any question not found locally, and copies each found question's
' CurrentAnswerBackendName into a string field. Values are read once at construction, so an
' existing holder does not see a later answer change, and a Nothing window leaves every field at
' its default.
Imports WeltaRia.KBEnum
Imports ZALDETIA

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Holds the Frame group's Exterior Frame Material answer for one window, plus one flag pair
    ''' that the constructor leaves untouched.
    ''' </summary>
    Private Class WindowInfo_WNRCE51

        ''' <summary>
        ''' May be Nothing, since the constructor stores whatever it is given; every init method
        ''' checks this field before using it.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' The NotSet flag starts True and the value starts False, so the value alone cannot tell
        ''' an unset flag from a False result. Both keep these defaults after construction.
        ''' </summary>
        Public CFNotSet_AcI45Cal As Boolean = True
        Public CF_AcI45Cal As Boolean

        Public Group1_Frame As QuestionGroup
        ''' <summary>
        ''' Stays Nothing when neither the window's Frame group nor the parent window search yields
        ''' the question.
        ''' </summary>
        Public Q2_Frame_ExteriorFrameMaterial As Question
        ''' <summary>
        ''' Holds the backend name of the answer current at construction time. It stays Nothing when
        ''' the question was not found in either place.
        ''' </summary>
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

        ''' <summary>
        ''' Resolves the question in three steps: a local group lookup by name, a parent-window
        ''' search only if the local lookup gave Nothing, then a one-time copy of the current
        ''' answer. The early exit covers the constructor being handed a Nothing window.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            ' The result is checked for Nothing before use. If no Frame group comes back, the
            ' local question lookup is skipped and the parent search below is the only source.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions.Item("Exterior Frame Material")
            End If

            ' The fallback runs only for a window that has a parent. For a top-level window whose
            ' own group lacks the question, the question stays Nothing.
            If (oWindow.ParentWindow IsNot Nothing) Then
                ' Only serves as the group argument to FindQuestion and is dropped afterwards.
                ' Group1_Frame keeps what the local lookup gave, even when the question comes from
                ' the parent.
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    ' The question field is passed as an argument, and the check below reads that
                    ' field again. A match from the parent therefore has to arrive through that
                    ' argument.
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oTmpGroup, Q2_Frame_ExteriorFrameMaterial)
                End If
            End If
            ' Guards the answer copy, so an unresolved question leaves the answer string Nothing
            ' instead of failing on a null reference.
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow must be assigned before InitQuestions1 runs, because that method reads only the
        ''' field and never the constructor parameter.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds the Unit Type group's Mulling Construction Method answer together with the window's
    ''' product type and product configuration.
    ''' </summary>
    Private Class WindowInfo_WNRCE9

        Public oWindow As AWindow

        ''' <summary>
        ''' The Nothing initializer gives each field its type's default value, and that value
        ''' remains when the window is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
        Public iPConf As WeltaRia.ProductConfigurations = Nothing

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        ''' <summary>
        ''' Copies two window properties once. Later changes to the window's product type or
        ''' configuration are not reflected here.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            iPType = Me.oWindow.ProductType
            iPConf = Me.oWindow.ProductConfiguration

        End Sub

        ''' <summary>
        ''' Uses the same local-then-parent lookup as the other holders, here for the Mulling
        ''' Construction Method question in the Unit Type group.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                ' Skipped when the local group already supplied the question, so a local match
                ' always takes precedence over one in the parent.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oTmpGroup, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Neither init method reads fields set by the other, so swapping their order would not
        ''' change the result. The only order that matters is assigning oWindow first.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields and steps as WindowInfo_WNRCE9 but is a separate class, so an edit to
    ''' one does not reach the other.
    ''' </summary>
    Private Class WindowInfo_WNRCE33

        Public oWindow As AWindow

        Public iPType As WeltaRia.ProductTypes = Nothing
        Public iPConf As WeltaRia.ProductConfigurations = Nothing

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            ' ProductType and ProductConfiguration are read from the window itself, never from its
            ' parent. The question lookup below, by contrast, can fall back to the parent.
            iPType = Me.oWindow.ProductType
            iPConf = Me.oWindow.ProductConfiguration

        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
            End If

            ' With no parent window and no local Unit Type group, both the question and its answer
            ' stay Nothing.
            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oTmpGroup, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Construction order is the same as in the other holders: store the window, copy the
        ''' properties, then resolve the question.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' A third holder with the same content as WindowInfo_WNRCE9 and WindowInfo_WNRCE33, kept as
    ''' its own type.
    ''' </summary>
    Private Class WindowInfo_WNRCE8

        Public oWindow As AWindow

        Public iPType As WeltaRia.ProductTypes = Nothing
        Public iPConf As WeltaRia.ProductConfigurations = Nothing

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        ''' <summary>
        ''' Returns early for a Nothing window, leaving iPType and iPConf at the defaults from their
        ''' initializers.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            iPType = Me.oWindow.ProductType
            iPConf = Me.oWindow.ProductConfiguration

        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                ' The parent search is attempted even when Group1_UnitType was found locally but
                ' lacked this question, not only when the whole group is missing.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oTmpGroup, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The window is stored before either init method runs, because both methods start by
        ''' testing the field for Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds only the Mulling Construction Method answer, without product type or configuration
    ''' fields, so its constructor has no InitOtherFields step.
    ''' </summary>
    Private Class WindowInfo_WRAE11

        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            ' A missing local Unit Type group skips straight to the parent search below.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                ' The parent's FindQuestion receives the same group and question names as the
                ' local lookup, so both literals must change together.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oTmpGroup, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Builds the snapshot at once; nothing in the class refreshes the answer afterwards.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds the Unit Type group's Operation / Venting answer for one window.
    ''' </summary>
    Private Class WindowInfo_WRPE79

        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperationVenting As Question
        Public QV2_UnitType_OperationVentingAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                ' The same literal question name, with spaces and a slash, is used here and in the
                ' parent search, so both must be kept identical.
                Q2_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oTmpGroup, Q2_UnitType_OperationVenting)
                End If
            End If
            ' The answer is copied only after one of the two lookups produced a question;
            ' otherwise the string stays Nothing.
            If Q2_UnitType_OperationVenting IsNot Nothing Then
                QV2_UnitType_OperationVentingAnswer = Q2_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window and resolves the single question; there is no other field to fill.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Pairs the window's series ID with its Exterior Frame Material answer.
    ''' </summary>
    Private Class WindowInfo_WRPE405

        Public oWindow As AWindow

        ''' <summary>
        ''' An Int32 defaults to 0, which is the value left when the window is Nothing.
        ''' </summary>
        Public iSeriesID As System.Int32

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            ' Read directly from the window, never from the parent window, even when the question
            ' below comes from the parent.
            iSeriesID = Me.oWindow.SeriesID

        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions.Item("Exterior Frame Material")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oTmpGroup, Q2_Frame_ExteriorFrameMaterial)
                End If
            End If
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 each check oWindow on their own, so either can return
        ''' early without affecting the other.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Same content as WindowInfo_WRPE405, defined as a separate class.
    ''' </summary>
    Private Class WindowInfo_WRPE283

        Public oWindow As AWindow

        Public iSeriesID As System.Int32

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            ' Copied once at construction; a later change to the window's series ID does not
            ' update this field.
            iSeriesID = Me.oWindow.SeriesID

        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions.Item("Exterior Frame Material")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    ' Reached only when the window has a parent and the local Frame group did not
                    ' supply the question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oTmpGroup, Q2_Frame_ExteriorFrameMaterial)
                End If
            End If
            If Q2_Frame_ExteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds the Mulling Construction Method answer for one window, with no extra window
    ''' properties.
    ''' </summary>
    Private Class WindowInfo_MLAE161

        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                ' A question found locally is never replaced by one from the parent, because the
                ' search runs only while the field is Nothing.
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oTmpGroup, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds the Frame group's Weatherstrip Color answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV524

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_WeatherstripColor As Question
        Public QV2_Frame_WeatherstripColorAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_WeatherstripColor = Group1_Frame.Questions.Item("Weatherstrip Color")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_Frame_WeatherstripColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Weatherstrip Color", oTmpGroup, Q2_Frame_WeatherstripColor)
                End If
            End If
            ' The answer string keeps the backend name, not a display text, as in the other
            ' holders.
            If Q2_Frame_WeatherstripColor IsNot Nothing Then
                QV2_Frame_WeatherstripColorAnswer = Q2_Frame_WeatherstripColor.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Carries only the window and one flag pair. The constructor runs no lookups, so the flags
    ''' keep their initial values, NotSet True and value False, until something else assigns them.
    ''' </summary>
    Private Class WindowInfo_WNAIV485

        Public oWindow As AWindow

        Public CFNotSet_AcI431Cclp As Boolean = True
        Public CF_AcI431Cclp As Boolean

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

        End Sub
    End Class

    ''' <summary>
    ''' Holds the Frame group's Frame Thickness answer. The answer is kept as a string, exactly as
    ''' returned by CurrentAnswerBackendName.
    ''' </summary>
    Private Class WindowInfo_WNAIV486

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_FrameThickness As Question
        Public QV2_Frame_FrameThicknessAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_FrameThickness = Group1_Frame.Questions.Item("Frame Thickness")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_Frame_FrameThickness Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Frame Thickness", oTmpGroup, Q2_Frame_FrameThickness)
                End If
            End If
            If Q2_Frame_FrameThickness IsNot Nothing Then
                QV2_Frame_FrameThicknessAnswer = Q2_Frame_FrameThickness.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Combines the Jamb Width answer, the window's product type and two flag pairs that
    ''' construction leaves at their defaults.
    ''' </summary>
    Private Class WindowInfo_WNAIV487

        Public oWindow As AWindow

        Public iPType As WeltaRia.ProductTypes = Nothing

        Public CFNotSet_A13I509Cclp As Boolean = True
        Public CF_A13I509Cclp As Boolean

        Public CFNotSet_AcI431Cclp As Boolean = True
        Public CF_AcI431Cclp As Boolean

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            ' Only the product type is copied here. Unlike the WNRCE holders, this class has no
            ' configuration field.
            iPType = Me.oWindow.ProductType

        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions.Item("Jamb Width")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oTmpGroup, Q2_Frame_JambWidth)
                End If
            End If
            If Q2_Frame_JambWidth IsNot Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Fills iPType first, then the Jamb Width question; the two flag pairs are not touched
        ''' here.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds the Frame group's Sill Finish answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV23

        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillFinish As Question
        Public QV2_Frame_SillFinishAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillFinish = Group1_Frame.Questions.Item("Sill Finish")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_Frame_SillFinish Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", oTmpGroup, Q2_Frame_SillFinish)
                End If
            End If
            If Q2_Frame_SillFinish IsNot Nothing Then
                QV2_Frame_SillFinishAnswer = Q2_Frame_SillFinish.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds the Unit Type group's Swing Orientation answer plus one flag pair that starts as not
    ''' set.
    ''' </summary>
    Private Class WindowInfo_WNAIV42

        Public oWindow As AWindow

        Public CFNotSet_AcI674Cas As Boolean = True
        Public CF_AcI674Cas As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SwingOrientation As Question
        Public QV2_UnitType_SwingOrientationAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oTmpGroup, Q2_UnitType_SwingOrientation)
                End If
            End If
            If Q2_UnitType_SwingOrientation IsNot Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds three Unit Type answers and the window's series ID, using the same lookup pattern
    ''' applied to several questions.
    ''' </summary>
    Private Class WindowInfo_WNAIV193

        Public oWindow As AWindow

        Public iSeriesID As System.Int32

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_AluminiumPostShape As Question
        Public QV2_UnitType_AluminiumPostShapeAnswer As String
        Public Q3_UnitType_MullingConstructionMethod As Question
        Public QV3_UnitType_MullingConstructionMethodAnswer As String
        Public Q4_UnitType_MastergrainFrame As Question
        Public QV4_UnitType_MastergrainFrameAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            iSeriesID = Me.oWindow.SeriesID

        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            ' One group lookup feeds all three question lookups. If the group comes back Nothing,
            ' all three questions go to the parent search.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_AluminiumPostShape = Group1_UnitType.Questions.Item("Aluminium Post Shape")
                Q3_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
                Q4_UnitType_MastergrainFrame = Group1_UnitType.Questions.Item("Mastergrain Frame")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                ' The single oTmpGroup is reused across the three searches without being reset.
                ' Each later call therefore receives whatever an earlier call left in it.
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                ' Each question is searched in the parent independently, so a holder can end with
                ' some answers from the local group and others from the parent.
                If Q2_UnitType_AluminiumPostShape Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Aluminium Post Shape", oTmpGroup, Q2_UnitType_AluminiumPostShape)
                End If
                If Q3_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oTmpGroup, Q3_UnitType_MullingConstructionMethod)
                End If
                If Q4_UnitType_MastergrainFrame Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", oTmpGroup, Q4_UnitType_MastergrainFrame)
                End If
            End If
            ' Each answer is copied only for its own resolved question. An unresolved question
            ' leaves just its own string Nothing, and the others are still filled.
            If Q2_UnitType_AluminiumPostShape IsNot Nothing Then
                QV2_UnitType_AluminiumPostShapeAnswer = Q2_UnitType_AluminiumPostShape.CurrentAnswerBackendName
            End If
            If Q3_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV3_UnitType_MullingConstructionMethodAnswer = Q3_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
            If Q4_UnitType_MastergrainFrame IsNot Nothing Then
                QV4_UnitType_MastergrainFrameAnswer = Q4_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()

            Me.InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds the Swing Orientation answer and seven flag pairs; only the question is resolved
    ''' during construction.
    ''' </summary>
    Private Class WindowInfo_WNAIV209

        Public oWindow As AWindow

        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean

        Public CFNotSet_A11I519Cac As Boolean = True
        Public CF_A11I519Cac As Boolean

        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean

        Public CFNotSet_A11I519Csl As Boolean = True
        Public CF_A11I519Csl As Boolean

        ''' <summary>
        ''' Like the other pairs, NotSet starts True and the value starts False.
        ''' </summary>
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean

        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean

        Public CFNotSet_A11I520Csl As Boolean = True
        Public CF_A11I520Csl As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_SwingOrientation As Question
        Public QV2_UnitType_SwingOrientationAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                'Can happen if used for different context, if so just return
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions.Item("Swing Orientation")
            End If

            If (oWindow.ParentWindow IsNot Nothing) Then
                Dim oTmpGroup As WeltaRia.QuestionGroup = Nothing

                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oTmpGroup, Q2_UnitType_SwingOrientation)
                End If
            End If
            If Q2_UnitType_SwingOrientation IsNot Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Only InitQuestions1 runs. The class has no InitOtherFields, and none of the flag
            ' pairs is assigned here.
            Me.InitQuestions1()

        End Sub
    End Class

End Class
