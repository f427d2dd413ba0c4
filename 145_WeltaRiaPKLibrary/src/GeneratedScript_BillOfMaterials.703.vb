' Builds small per-window objects that read a fixed set of configuration questions and their
' current answers from a WeltaRia window, one time, when the object is made. A typical constructor
' stores the AWindow, copies the series ID (and in some classes the base product type), then looks
' up named question groups and questions. Any question missing from the window itself is looked up
' on its parent window under the same group and question name. Text answers are then copied from
' CurrentAnswerBackendName and the custom width from CurrentFloatValue, so later answer changes
' are not seen. With no window, or a question found nowhere, the fields keep their defaults:
' Nothing for questions and text, 0 for the series ID, NotSet for the product type and -1 for
' float values.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Proj.mdb Window WNAIV1033"
    Partial Private Class WindowInfo_WNAIV1033

        ''' <summary>
        ''' Each CFNotSet_ flag starts True. No Init method in this class writes to it, so it is
        ''' still True once the constructor returns.
        ''' </summary>
        Public CFNotSet_isCallFrameWidth4 As Boolean = True

        Public CFNotSet_isCallFrameWidth5 As Boolean = True

        Public CFNotSet_isCallFrameWidth6 As Boolean = True

        Public CFNotSet_isCallFrameWidth7 As Boolean = True

        Public CFNotSet_isCallFrameWidth8 As Boolean = True

        Public CFNotSet_isCallFrameWidth9 As Boolean = True

        Public CFNotSet_isCallFrameWidth10 As Boolean = True

        Public CFNotSet_isCallFrameWidth12 As Boolean = True

        Public CFNotSet_isCallFrameHeight6 As Boolean = True

        Public CFNotSet_isCallFrameHeight68 As Boolean = True

        Public CFNotSet_isCallFrameHeight610 As Boolean = True

        Public CFNotSet_isCallFrameHeight8 As Boolean = True

        ''' <summary>
        ''' Starts at -1 and stays -1 when "Custom Jamb Overall Width" is found on neither this
        ''' window nor its parent, so an absent question can be told apart from an entered value of
        ''' 0.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1

        ''' <summary>
        ''' Resolves questions in three passes: the window's own "Frame" group, then the parent
        ''' window for whatever is still Nothing, then copying the current answers. For example, if
        ''' this window has "Jamb Width" but not "Other Jamb Extension Width", only the second is
        ''' looked up on the parent.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            ' With no window, every question field stays Nothing and the float value stays at -1.
            If oWindow Is Nothing Then
                Return
            End If
            ' If the window has no "Frame" group, the three question fields stay Nothing here and
            ' rely entirely on the parent fallback below.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
            End If
            ' The fallback runs only when a parent exists. On a top-level window, any question its
            ' own group lacks stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                ' One group variable, set to Nothing here and not reset again, is passed to every
                ' FindQuestion call in this block.
                group = Nothing
                ' Only questions still Nothing are searched on the parent, so a question on the
                ' window itself always wins over the parent's copy.
                If Q2_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", group, Q2_Frame_OtherJambExtensionWidth)
                End If
                If Q3_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", group, Q3_Frame_JambWidth)
                End If
                If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", group, Q4_Frame_CustomJambOverallWidthFreeNumeric)
                End If
            End If
            ' Answers are read only after both lookups, so questions taken from the parent are
            ' read as well. Moving this block above the fallback would leave their answer fields
            ' unset.
            If Not Q2_Frame_OtherJambExtensionWidth Is Nothing Then
                QV2_Frame_OtherJambExtensionWidthAnswer = Q2_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_JambWidth Is Nothing Then
                QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                ' This reads the numeric value, not a backend name, because "Custom Jamb Overall
                ' Width" is a free-entry number and not a choice.
                QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub

        ''' <summary>
        ''' oWindow must be stored before the Init calls, because each of them returns at once when
        ''' it is Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Proj.mdb Window WNAIV1016"
    ''' <summary>
    ''' Captures the series ID and the single "Door Model" answer from the "Garden" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV1016
        Public oWindow As AWindow

        ''' <summary>
        ''' Copied from the window's SeriesID. It stays 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        Public Group1_Garden As WeltaRia.QuestionGroup

        Public Q2_Garden_DoorModel As WeltaRia.Question

        ''' <summary>
        ''' Nothing when "Door Model" is found neither on this window nor on its parent.
        ''' </summary>
        Public QV2_Garden_DoorModelAnswer As String

        ''' <summary>
        ''' Kept apart from question lookup so the series ID is set even when no question group
        ''' matches.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The own-window lookup runs first. A missing "Garden" group here is not an error,
            ' because the parent search below may still find the question.
            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Not Group1_Garden Is Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                group = Nothing
                If Q2_Garden_DoorModel Is Nothing Then
                    ' The group and question names must match the text written in the direct
                    ' lookup above, or the two paths would resolve different questions.
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", group, Q2_Garden_DoorModel)
                End If
            End If
            If Not Q2_Garden_DoorModel Is Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Proj.mdb Window WNAIV1023"
    ''' <summary>
    ''' Captures the series ID and four "Frame" questions. Three are read as backend answer names
    ''' and the custom width is read as a float.
    ''' </summary>
    Private Class WindowInfo_WNAIV1023
        Public oWindow As AWindow

        Public iSeriesID As Integer

        ''' <summary>
        ''' Each CFNotSet_/CF_ pair shares a suffix. The NotSet flag starts True and its CF_ value
        ''' starts False, and nothing in this class changes either one.
        ''' </summary>
        Public CFNotSet_isCallFrameWidth4 As Boolean = True

        Public CF_isCallFrameWidth4 As Boolean

        Public CFNotSet_isCallFrameWidth5 As Boolean = True

        Public CF_isCallFrameWidth5 As Boolean

        Public CFNotSet_isCallFrameWidth6 As Boolean = True

        Public CF_isCallFrameWidth6 As Boolean

        Public CFNotSet_isCallFrameWidth7 As Boolean = True

        Public CF_isCallFrameWidth7 As Boolean

        Public CFNotSet_isCallFrameWidth8 As Boolean = True

        Public CF_isCallFrameWidth8 As Boolean

        Public CFNotSet_isCallFrameWidth9 As Boolean = True

        Public CF_isCallFrameWidth9 As Boolean

        Public CFNotSet_isCallFrameWidth10 As Boolean = True

        Public CF_isCallFrameWidth10 As Boolean

        Public CFNotSet_isCallFrameWidth12 As Boolean = True

        Public CF_isCallFrameWidth12 As Boolean

        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_JambWidth As WeltaRia.Question

        Public QV2_Frame_JambWidthAnswer As String

        Public Q3_Frame_OtherJambExtensionWidth As WeltaRia.Question

        Public QV3_Frame_OtherJambExtensionWidthAnswer As String

        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question

        ''' <summary>
        ''' Keeps -1 when the custom width question is found nowhere. Callers should test for -1
        ''' rather than 0.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1

        Public Q5_Frame_BrickmouldorNailFin As WeltaRia.Question

        Public QV5_Frame_BrickmouldorNailFinAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Same three-pass resolution as the other classes. Own group first, parent for gaps, then
        ''' a snapshot of the answers.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                ' "Brickmould or Nail Fin" is matched as this exact literal text, spaces included.
                Q5_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                group = Nothing
                If Q2_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", group, Q2_Frame_JambWidth)
                End If
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", group, Q3_Frame_OtherJambExtensionWidth)
                End If
                If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", group, Q4_Frame_CustomJambOverallWidthFreeNumeric)
                End If
                If Q5_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", group, Q5_Frame_BrickmouldorNailFin)
                End If
            End If
            ' Each answer is copied only when its question was found, so a missing question leaves
            ' its answer field as Nothing instead of causing an error.
            If Not Q2_Frame_JambWidth Is Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Not Q5_Frame_BrickmouldorNailFin Is Nothing Then
                QV5_Frame_BrickmouldorNailFinAnswer = Q5_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Proj.mdb Window WNAIV1004"
    ''' <summary>
    ''' Same shape as WindowInfo_WNAIV1023, plus "Interior Frame Material", which shifts the
    ''' numbering so the custom width is Q5/QV5 and the nail-fin question is Q6/QV6 here.
    ''' </summary>
    Private Class WindowInfo_WNAIV1004
        Public oWindow As AWindow

        Public iSeriesID As Integer

        ''' <summary>
        ''' These flags follow the same pairing and start values as in WindowInfo_WNAIV1023.
        ''' </summary>
        Public CFNotSet_isCallFrameWidth4 As Boolean = True

        Public CF_isCallFrameWidth4 As Boolean

        Public CFNotSet_isCallFrameWidth5 As Boolean = True

        Public CF_isCallFrameWidth5 As Boolean

        Public CFNotSet_isCallFrameWidth6 As Boolean = True

        Public CF_isCallFrameWidth6 As Boolean

        Public CFNotSet_isCallFrameWidth7 As Boolean = True

        Public CF_isCallFrameWidth7 As Boolean

        Public CFNotSet_isCallFrameWidth8 As Boolean = True

        Public CF_isCallFrameWidth8 As Boolean

        Public CFNotSet_isCallFrameWidth9 As Boolean = True

        Public CF_isCallFrameWidth9 As Boolean

        Public CFNotSet_isCallFrameWidth10 As Boolean = True

        Public CF_isCallFrameWidth10 As Boolean

        Public CFNotSet_isCallFrameWidth12 As Boolean = True

        Public CF_isCallFrameWidth12 As Boolean

        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question

        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        Public Q3_Frame_JambWidth As WeltaRia.Question

        Public QV3_Frame_JambWidthAnswer As String

        Public Q4_Frame_OtherJambExtensionWidth As WeltaRia.Question

        Public QV4_Frame_OtherJambExtensionWidthAnswer As String

        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question

        ''' <summary>
        ''' -1 until "Custom Jamb Overall Width" is found and read. Note it is QV5 in this class,
        ''' not QV4.
        ''' </summary>
        Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1

        Public Q6_Frame_BrickmouldorNailFin As WeltaRia.Question

        Public QV6_Frame_BrickmouldorNailFinAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Questions are looked up and read in the order they appear in the group's field list.
        ''' Each is independent, so the order does not change the result.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q5_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                Q6_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                group = Nothing
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", group, Q2_Frame_InteriorFrameMaterial)
                End If
                If Q3_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", group, Q3_Frame_JambWidth)
                End If
                If Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", group, Q4_Frame_OtherJambExtensionWidth)
                End If
                If Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", group, Q5_Frame_CustomJambOverallWidthFreeNumeric)
                End If
                If Q6_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", group, Q6_Frame_BrickmouldorNailFin)
                End If
            End If
            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_JambWidth Is Nothing Then
                QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Not Q6_Frame_BrickmouldorNailFin Is Nothing Then
                QV6_Frame_BrickmouldorNailFinAnswer = Q6_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Proj.mdb Window WNAIV1011"
    ''' <summary>
    ''' Holds only the window and its series ID. No questions are looked up, so construction touches
    ''' nothing but SeriesID.
    ''' </summary>
    Private Class WindowInfo_WNAIV1011
        Public oWindow As AWindow

        Public iSeriesID As Integer

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' No InitQuestions call is needed here because this class declares no question fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class
#End Region

#Region "Proj.mdb Window WNAIV1010"
    ''' <summary>
    ''' Identical in behavior to WindowInfo_WNAIV1011: it captures only the series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV1010
        Public oWindow As AWindow

        Public iSeriesID As Integer

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class
#End Region

#Region "Proj.mdb Window WNAIV1030"
    ''' <summary>
    ''' Captures the series ID, the base product type and one "Frame" question about interior J
    ''' trim.
    ''' </summary>
    Private Class WindowInfo_WNAIV1030
        Public oWindow As AWindow

        Public iSeriesID As Integer

        ''' <summary>
        ''' Stays NotSet when the window is Nothing. Otherwise InitOtherFields copies
        ''' BaseProductType.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = WeltaRia.ProductTypes.NotSet

        ''' <summary>
        ''' Unlike the pairs in other classes, these suffixes name two-part ranges such as 07, 78
        ''' and 1012. They use the same NotSet/CF_ start values: True and False.
        ''' </summary>
        Public CFNotSet_isCallFrameWidth07 As Boolean = True

        Public CF_isCallFrameWidth07 As Boolean

        Public CFNotSet_isCallFrameWidth78 As Boolean = True

        Public CF_isCallFrameWidth78 As Boolean

        Public CFNotSet_isCallFrameWidth89 As Boolean = True

        Public CF_isCallFrameWidth89 As Boolean

        Public CFNotSet_isCallFrameWidth910 As Boolean = True

        Public CF_isCallFrameWidth910 As Boolean

        Public CFNotSet_isCallFrameWidth010 As Boolean = True

        Public CF_isCallFrameWidth010 As Boolean

        Public CFNotSet_isCallFrameWidth1012 As Boolean = True

        Public CF_isCallFrameWidth1012 As Boolean

        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_InteriorPVCJTrim34 As WeltaRia.Question

        Public QV2_Frame_InteriorPVCJTrim34Answer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                ' The doubled quotes are VB string escapes, so the question name being matched
                ' contains literal quote characters around J and after 3/4.
                Q2_Frame_InteriorPVCJTrim34 = Group1_Frame.Questions("Interior PVC ""J"" Trim 3/4""")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                group = Nothing
                If Q2_Frame_InteriorPVCJTrim34 Is Nothing Then
                    ' The parent lookup uses the identical escaped literal. Changing one copy
                    ' without the other would make the two paths disagree.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior PVC ""J"" Trim 3/4""", group, Q2_Frame_InteriorPVCJTrim34)
                End If
            End If
            If Not Q2_Frame_InteriorPVCJTrim34 Is Nothing Then
                QV2_Frame_InteriorPVCJTrim34Answer = Q2_Frame_InteriorPVCJTrim34.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Proj.mdb Window WNAIV1014"
    ''' <summary>
    ''' Captures the series ID, the base product type and three answers from the "Unit Type" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV1014
        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public iBasePType As WeltaRia.ProductTypes = WeltaRia.ProductTypes.NotSet

        Public Group1_UnitType As WeltaRia.QuestionGroup

        Public Q2_UnitType_UnitType As WeltaRia.Question

        Public QV2_UnitType_UnitTypeAnswer As String

        Public Q3_UnitType_Assembly As WeltaRia.Question

        Public QV3_UnitType_AssemblyAnswer As String

        Public Q4_UnitType_ShippingMethod As WeltaRia.Question

        Public QV4_UnitType_ShippingMethodAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group and the question are both named "Unit Type". These are separate lookups,
            ' one on QuestionGroups and one on Questions.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
                Q4_UnitType_ShippingMethod = Group1_UnitType.Questions("Shipping Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                group = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    ' Each FindQuestion call passes the group name as well as the question name,
                    ' so the parent search stays inside "Unit Type".
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", group, Q2_UnitType_UnitType)
                End If
                If Q3_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", group, Q3_UnitType_Assembly)
                End If
                If Q4_UnitType_ShippingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Shipping Method", group, Q4_UnitType_ShippingMethod)
                End If
            End If
            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_Assembly Is Nothing Then
                QV3_UnitType_AssemblyAnswer = Q3_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If Not Q4_UnitType_ShippingMethod Is Nothing Then
                QV4_UnitType_ShippingMethodAnswer = Q4_UnitType_ShippingMethod.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class
#End Region

#Region "Proj.mdb Window WNAIV1025"
    Partial Private Class WindowInfo_WNAIV1025
        ''' <summary>
        ''' Reads questions from three groups, "Frame", "Hardware" and "Unit Type". Each group is
        ''' handled by its own InitQuestions method, with its own local group variable and parent
        ''' fallback, so the three methods do not depend on each other's order.
        ''' </summary>
        Public oWindow As AWindow

        Public iSeriesID As Integer

        ''' <summary>
        ''' Height flags carry no paired CFNotSet_ flag in this class and start False.
        ''' </summary>
        Public CF_isCallFrameHeight6 As Boolean

        Public CF_isCallFrameHeight68 As Boolean

        Public CF_isCallFrameHeight610 As Boolean

        Public CF_isCallFrameHeight8 As Boolean

        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question

        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        Public Q3_Frame_JambWidth As WeltaRia.Question

        Public QV3_Frame_JambWidthAnswer As String

        Public Q4_Frame_OtherJambExtensionWidth As WeltaRia.Question

        Public QV4_Frame_OtherJambExtensionWidthAnswer As String

        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question

        ''' <summary>
        ''' The Q number (11) does not follow the Frame group's order. The suffix numbers here are
        ''' labels, not positions.
        ''' </summary>
        Public Q11_Frame_BrickmouldorNailFin As WeltaRia.Question

        Public QV11_Frame_BrickmouldorNailFinAnswer As String

        Public Group6_Hardware As WeltaRia.QuestionGroup

        Public Q7_Hardware_SecurityBar As WeltaRia.Question

        Public QV7_Hardware_SecurityBarAnswer As String

        Public Q10_Hardware_LockType As WeltaRia.Question

        Public QV10_Hardware_LockTypeAnswer As String

        Public Group8_UnitType As WeltaRia.QuestionGroup

        Public Q9_UnitType_OperatingPanelExteriorView As WeltaRia.Question

        Public QV9_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub

        ''' <summary>
        ''' Frame lookup, with the same own-window-then-parent order as the other classes. Besides
        ''' the backend answers, it reads the custom width as a float.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
                Q3_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q5_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
                ' Read in the same call sequence as the other Frame questions, even though its
                ' number is out of sequence.
                Q11_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                group = Nothing
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", group, Q2_Frame_InteriorFrameMaterial)
                End If
                If Q3_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", group, Q3_Frame_JambWidth)
                End If
                If Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", group, Q4_Frame_OtherJambExtensionWidth)
                End If
                If Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", group, Q5_Frame_CustomJambOverallWidthFreeNumeric)
                End If
                If Q11_Frame_BrickmouldorNailFin Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", group, Q11_Frame_BrickmouldorNailFin)
                End If
            End If
            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_JambWidth Is Nothing Then
                QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
            If Not Q11_Frame_BrickmouldorNailFin Is Nothing Then
                QV11_Frame_BrickmouldorNailFinAnswer = Q11_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Handles only the "Hardware" group. A missing group leaves both questions to the parent
        ''' fallback.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            Group6_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group6_Hardware Is Nothing Then
                Q7_Hardware_SecurityBar = Group6_Hardware.Questions("Security Bar")
                Q10_Hardware_LockType = Group6_Hardware.Questions("Lock Type")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                group = Nothing
                If Q7_Hardware_SecurityBar Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", group, Q7_Hardware_SecurityBar)
                End If
                ' The group variable passed here is the same one the previous call used, not reset
                ' to Nothing in between.
                If Q10_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", group, Q10_Hardware_LockType)
                End If
            End If
            If Not Q7_Hardware_SecurityBar Is Nothing Then
                QV7_Hardware_SecurityBarAnswer = Q7_Hardware_SecurityBar.CurrentAnswerBackendName
            End If
            If Not Q10_Hardware_LockType Is Nothing Then
                QV10_Hardware_LockTypeAnswer = Q10_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Handles only the "Unit Type" group. The question name includes parentheses and must
        ''' match exactly as written.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If
            Group8_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group8_UnitType Is Nothing Then
                Q9_UnitType_OperatingPanelExteriorView = Group8_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim group As WeltaRia.QuestionGroup
                group = Nothing
                If Q9_UnitType_OperatingPanelExteriorView Is Nothing Then
                    ' Used only when this window lacks the question. The parent's answer is then
                    ' copied below like a local one.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", group, Q9_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Not Q9_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV9_UnitType_OperatingPanelExteriorViewAnswer = Q9_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
    End Class
#End Region
End Class
