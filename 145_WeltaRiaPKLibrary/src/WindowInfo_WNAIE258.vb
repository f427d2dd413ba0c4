' Reads a window's series ID and three "Frame" answers when the object is built: the custom
' exterior jamb extension depth as a float, and the extension width and jamb width as answer
' backend names. The constructor stores the window, then runs InitOtherFields and InitQuestions1;
' both return at once if the window is Nothing, leaving every field at its default. Each question
' is looked up in the window's own "Frame" group first. Only questions that are still missing are
' then searched for through the parent window.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Private Class WindowInfo_WNAIE258
    Public oWindow As WeltaRia.AWindow
    Public iSeriesID As Integer
    Public Group1_Frame As WeltaRia.QuestionGroup
    Public Q2_Frame_CustomExteriorJambExtensionDepthFreeNumeric As WeltaRia.Question
    ''' <summary>
    ''' -1 stays here when the depth question is found neither locally nor through the parent, so
    ''' readers can tell a missing question from a read value.
    ''' </summary>
    Public QV2_Frame_CustomExteriorJambExtensionDepthFloatValue As Single = -1
    Public Q3_Frame_CustomExteriorJambExtensionWidth As WeltaRia.Question
    Public QV3_Frame_CustomExteriorJambExtensionWidthAnswer As String
    Public Q4_Frame_JambWidth As WeltaRia.Question
    Public QV4_Frame_JambWidthAnswer As String

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitOtherFields()
      If oWindow Is Nothing Then
        Return
      End If
      iSeriesID = oWindow.SeriesID
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Private Sub InitQuestions1()
      If oWindow Is Nothing Then
        Return
      End If
      Group1_Frame = oWindow.QuestionGroups("Frame")
      If Group1_Frame IsNot Nothing Then
        Q2_Frame_CustomExteriorJambExtensionDepthFreeNumeric = Group1_Frame.Questions("Custom Exterior Jamb Extension Depth")
        Q3_Frame_CustomExteriorJambExtensionWidth = Group1_Frame.Questions("Custom Exterior Jamb Extension Width")
        Q4_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
      End If
      If oWindow.ParentWindow IsNot Nothing Then
        ' One oParentGroup variable is passed to all three parent lookups below rather than a
        ' fresh one per question, and it is not reset between them.
        Dim oParentGroup As WeltaRia.QuestionGroup = Nothing
        If Q2_Frame_CustomExteriorJambExtensionDepthFreeNumeric Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Depth", oParentGroup, Q2_Frame_CustomExteriorJambExtensionDepthFreeNumeric)
        End If
        If Q3_Frame_CustomExteriorJambExtensionWidth Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Width", oParentGroup, Q3_Frame_CustomExteriorJambExtensionWidth)
        End If
        If Q4_Frame_JambWidth Is Nothing Then
          oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oParentGroup, Q4_Frame_JambWidth)
        End If
      End If
      If Q2_Frame_CustomExteriorJambExtensionDepthFreeNumeric IsNot Nothing Then
        QV2_Frame_CustomExteriorJambExtensionDepthFloatValue = Q2_Frame_CustomExteriorJambExtensionDepthFreeNumeric.CurrentFloatValue
      End If
      If Q3_Frame_CustomExteriorJambExtensionWidth IsNot Nothing Then
        QV3_Frame_CustomExteriorJambExtensionWidthAnswer = Q3_Frame_CustomExteriorJambExtensionWidth.CurrentAnswerBackendName
      End If
      If Q4_Frame_JambWidth IsNot Nothing Then
        QV4_Frame_JambWidthAnswer = Q4_Frame_JambWidth.CurrentAnswerBackendName
      End If
    End Sub

    <WeltaRia.JitInPKCachingAttribute>
    Public Sub New(ByVal oWindow As WeltaRia.AWindow)
      Me.oWindow = oWindow
      InitOtherFields()
      InitQuestions1()
    End Sub
  End Class

End Class
