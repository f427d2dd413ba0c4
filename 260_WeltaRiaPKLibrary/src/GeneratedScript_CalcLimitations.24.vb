' Caches values that limitation calculations read from model objects. Each nested class holds one
' object (a window, grille application, window set, wrapping or window group), and some copy
' chosen fields, question answers and dimension values into public fields when constructed. The
' window info class instead builds its list of all windows and subunits on first request and keeps
' it. Constructors store the object before calling init routines, which return early when it is
' Nothing and leave field defaults in place.
Option Explicit On

Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

    ' A wrapper class is necessary to provide a half-way compatible API for the NonCS scripting dictionary in order to fix
    ' defects 82310, 46285 & 49809. See more details in defect 49809 & 82833
    '*****************this class was auto generated. If you change this class save the class name changes in CalcLimitationsScriptUtility.vb*************************
    Partial Private Class WindowInfo_LIM
        ''' <summary>
        ''' Builds the list on first call only and returns the same instance afterwards. It needs
        ''' the whole chain from window to window set to window group to be present.
        ''' </summary>
        Public Function GetAllUnitsSubunits() As WeltaRia.WindowList
            If m_lAllUnitsSubunits Is Nothing Then
                If oWindow IsNot Nothing AndAlso oWindow.ParentWindowset IsNot Nothing AndAlso _
                        oWindow.ParentWindowset.ParentWindowGroup IsNot Nothing Then
                    m_lAllUnitsSubunits = oWindow.ParentWindowset.ParentWindowGroup.GetAllWindowsAndSubunits(True, True)
                Else
                    ' Gives callers a list instead of Nothing. This list is also cached, so later
                    ' calls return it even if the parents are set afterwards.
                    m_lAllUnitsSubunits = New WeltaRia.WindowList(0)
                End If
            End If
            Return m_lAllUnitsSubunits
        End Function
    End Class

    Private Class GrilleAppInfo_LIM
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Integer
        Public Q17_ga_PaintGrilles As WeltaRia.Question
        ''' <summary>
        ''' Stays Nothing when ga is Nothing or the question is missing.
        ''' </summary>
        Public QV17_ga_PaintGrillesAnswer As String
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If ga Is Nothing Then Return
            Q17_ga_PaintGrilles = ga.Questions("Paint Grilles")
            If Q17_ga_PaintGrilles IsNot Nothing Then QV17_ga_PaintGrillesAnswer = Q17_ga_PaintGrilles.CurrentAnswerBackendName
        End Sub
        '*****************this class was auto generated. If you change this class save the class name changes in CalcLimitationsScriptUtility.vb*************************
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            ' Must be assigned first because both init routines read ga.
            Me.ga = ga
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    Private Class WindowSetInfo_LIM
        Public windowSet As WeltaRia.AWindowset
        Public iWSPType As WeltaRia.ProductTypes = 0
        Public D39_OverallFrameWidthFree As WeltaRia.Dimension
        ''' <summary>
        ''' Keeps -1 when there is no window set or no "Overall Frame Width" dimension, so callers
        ''' can tell it apart from a real width.
        ''' </summary>
        Public DV39_OverallFrameWidthValue As Single = -1
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If windowSet Is Nothing Then Return
            iWSPType = windowSet.ProductType
        End Sub
        <WeltaRia.JitInPKCaching()> Private Sub InitDimensions()
            If windowSet Is Nothing Then Return
            D39_OverallFrameWidthFree = windowSet.Dimensions.Item("Overall Frame Width")
            If D39_OverallFrameWidthFree IsNot Nothing Then DV39_OverallFrameWidthValue = D39_OverallFrameWidthFree.Value
        End Sub
        ''' <summary>
        ''' Assigns windowSet before the init routines that depend on it.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal windowSet As WeltaRia.AWindowset)
            Me.windowSet = windowSet
            InitOtherFields()
            InitDimensions()
        End Sub
    End Class

    Private Class WrapInfo_LIM
        Public oWrap As WeltaRia.MIREVELWrapping
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWrap As WeltaRia.MIREVELWrapping)
            Me.oWrap = oWrap
        End Sub
    End Class

    Private Class WindowGroupInfo_LIM
        Public windowGroup As WeltaRia.AWindowGroup
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal windowGroup As WeltaRia.AWindowGroup)
            Me.windowGroup = windowGroup
        End Sub
    End Class

End Class
