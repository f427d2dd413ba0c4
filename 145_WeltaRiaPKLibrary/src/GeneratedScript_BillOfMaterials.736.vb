' Wraps individual AWindow objects in small holder classes that read the window's series ID and
' the current answers to named configuration questions into public fields, once, when the object
' is built. Each constructor stores the window first and then runs its init routines in a fixed
' order. Every routine reads oWindow and returns at once when it is Nothing, which leaves fields
' at their type defaults. Questions are looked up by group name and question name on the window
' itself, and any still missing are then searched on the window's ParentWindow through
' FindQuestion. A question that is found is reduced to its CurrentAnswerBackendName text, or to
' CurrentFloatValue for the custom jamb width, so later code can compare plain values.
Option Strict Off
Option Explicit On

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	Partial Private Class WindowInfo_WNPC607
		
#Region "Init_OtherFields"
        ''' <summary>
        ''' Copies SeriesID from the wrapped window into iSeriesID. With no window the field keeps
        ''' the Integer default 0, so a 0 can also mean that the constructor was given Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' The guard comes before the property read, so a Nothing window leaves the object
            ' half-filled instead of throwing during construction.
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
		''' <summary>
		''' The window must be stored before InitOtherFields runs, because that routine reads
		''' Me.oWindow and not the parameter. Swapping the two lines would always leave iSeriesID at
		''' 0.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            ' The nested class names no base type, so this call reaches Object's constructor and
            ' adds no state of its own.
            MyBase.New()
			Me.oWindow = oWindow
			Me.InitOtherFields()
		end sub
    End Class
    
    ''' <summary>
    ''' Holds answers from two question groups: Paint and Exterior Color from Color / Finish, and
    ''' Exterior Aluminum Base Color from Base Color. Each is kept both as the Question object and
    ''' as its answer text, together with the window's series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC609
		
		Public oWindow As AWindow
		Public iSeriesID As Integer
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        ''' <summary>
        ''' Stays Nothing when the Paint question is found neither on the window nor on its parent,
        ''' so readers should test for Nothing before comparing it with an expected answer name.
        ''' </summary>
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q5_ColorFinish_ExteriorColor As Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String
        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String
        
#Region "Init_OtherFields"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
#Region "InitQuestions"
        ''' <summary>
        ''' Resolves the two Color / Finish questions in three stages: the window's own group, then
        ''' the parent window for whichever is still Nothing, then answer extraction for whichever
        ''' was found.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' If the window has no Color / Finish group, the Nothing check below skips both inner
            ' lookups and both question fields are left for the parent search.
            Group1_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Not Group1_ColorFinish Is Nothing Then
                Q2_ColorFinish_Paint = Group1_ColorFinish.Questions("Paint")
                Q5_ColorFinish_ExteriorColor = Group1_ColorFinish.Questions("Exterior Color")
            End If
            
            ' The parent search runs even when the group was found, and it fills only the
            ' questions that group lacked. For example, if the window's group has Paint but not
            ' Exterior Color, only Exterior Color is searched on the parent. Group1_ColorFinish
            ' keeps what the window gave, so it can be Nothing while the question fields are set
            ' from the parent.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                ' tempGroup is passed as FindQuestion's group argument, and both calls in this
                ' block reuse the same local. Its value is never read afterwards, so nothing may
                ' rely on which group it ends up holding.
                If Q2_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", tempGroup, Q2_ColorFinish_Paint)
                If Q5_ColorFinish_ExteriorColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", tempGroup, Q5_ColorFinish_ExteriorColor)
            End If

            ' An answer is read only from a question that was found. A question missing from both
            ' the window and the parent leaves its answer field Nothing instead of causing a null
            ' reference here.
            If Not Q2_ColorFinish_Paint Is Nothing Then
                QV2_ColorFinish_PaintAnswer = Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Not Q5_ColorFinish_ExteriorColor Is Nothing Then
                QV5_ColorFinish_ExteriorColorAnswer = Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region
#Region "InitQuestions"
        ''' <summary>
        ''' Applies the same lookup pattern to the Base Color group. It uses none of the fields set
        ''' by InitQuestions1, so the two routines can run in either order.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' Group3_BaseColor is a separate field from Group1_ColorFinish, so a missing Base
            ' Color group does not affect the Color / Finish answers already read.
            Group3_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group3_BaseColor Is Nothing Then
                Q4_BaseColor_ExteriorAluminumBaseColor = Group3_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                ' The group name and the question name are the same strings used in the window
                ' lookup above, so the window and its parent are searched for the same question.
                If Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tempGroup, Q4_BaseColor_ExteriorAluminumBaseColor)
            End If

            If Not Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' After the window is stored, this runs InitOtherFields, InitQuestions1 and InitQuestions2
		''' in that order. The three routines write separate fields, so only the store has to come
		''' first.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
			Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
		end sub
    End Class
    
    ''' <summary>
    ''' Keeps only the window and its series ID and reads no questions.
    ''' </summary>
    Private Class WindowInfo_WNPC599
		
		Public oWindow As AWindow
		''' <summary>
		''' Filled only by InitOtherFields, and it stays 0 when the constructor receives Nothing.
		''' </summary>
		Public iSeriesID As Integer
        
#Region "Init_OtherFields"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
		''' <summary>
		''' Storing the window before calling InitOtherFields is what lets iSeriesID pick up the
		''' window's SeriesID.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
			Me.InitOtherFields()
		end sub
    End Class
    
    ''' <summary>
    ''' Reads the Pull Bar Style and Pull Bar Color answers from the Hardware group. This class has
    ''' no InitOtherFields, so it keeps no series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC605
		
		Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_PullBarStyle As Question
        Public QV2_Hardware_PullBarStyleAnswer As String
        Public Q3_Hardware_PullBarColor As Question
        Public QV3_Hardware_PullBarColorAnswer As String
        
#Region "InitQuestions"
        ''' <summary>
        ''' Both Hardware questions share one group lookup on the window. The parent fallback then
        ''' passes the same group name and question names to FindQuestion for each question still
        ''' Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_PullBarStyle = Group1_Hardware.Questions("Pull Bar Style")
                Q3_Hardware_PullBarColor = Group1_Hardware.Questions("Pull Bar Color")
            End If
            ' When the window has no parent, any question missing from its own Hardware group
            ' simply stays Nothing, and so does its answer.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_Hardware_PullBarStyle Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Style", tempGroup, Q2_Hardware_PullBarStyle)
                If Q3_Hardware_PullBarColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Pull Bar Color", tempGroup, Q3_Hardware_PullBarColor)
            End If

            ' Each answer string is taken once here. A later change to the question's answer
            ' updates the Question object held in Q2 or Q3, but not these strings.
            If Not Q2_Hardware_PullBarStyle Is Nothing Then
                QV2_Hardware_PullBarStyleAnswer = Q2_Hardware_PullBarStyle.CurrentAnswerBackendName
            End If
            If Not Q3_Hardware_PullBarColor Is Nothing Then
                QV3_Hardware_PullBarColorAnswer = Q3_Hardware_PullBarColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' Only InitQuestions1 runs, so every field of this class is settled by the end of the
		''' constructor.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Uses the same Hardware group name as WindowInfo_WNPC605 but reads the Cut Panel Handle and
    ''' Sash Lock questions.
    ''' </summary>
    Private Class WindowInfo_WNPC593
		
		Public oWindow As AWindow
        Public Group1_Hardware As QuestionGroup
        Public Q2_Hardware_CutPanelHandle As Question
        Public QV2_Hardware_CutPanelHandleAnswer As String
        Public Q3_Hardware_SashLock As Question
        Public QV3_Hardware_SashLockAnswer As String
        
#Region "InitQuestions"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' The group is looked up once, and both question reads depend on it being found;
            ' otherwise both fall through to the parent search.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_CutPanelHandle = Group1_Hardware.Questions("Cut Panel Handle")
                Q3_Hardware_SashLock = Group1_Hardware.Questions("Sash Lock")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                ' Each fallback call is guarded on its own, so a Sash Lock found on the window is
                ' not searched again when only Cut Panel Handle is missing.
                If Q2_Hardware_CutPanelHandle Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Cut Panel Handle", tempGroup, Q2_Hardware_CutPanelHandle)
                If Q3_Hardware_SashLock Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Sash Lock", tempGroup, Q3_Hardware_SashLock)
            End If

            ' Without a question found on the window or its parent,
            ' QV2_Hardware_CutPanelHandleAnswer stays Nothing.
            If Not Q2_Hardware_CutPanelHandle Is Nothing Then
                QV2_Hardware_CutPanelHandleAnswer = Q2_Hardware_CutPanelHandle.CurrentAnswerBackendName
            End If
            If Not Q3_Hardware_SashLock Is Nothing Then
                QV3_Hardware_SashLockAnswer = Q3_Hardware_SashLock.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' The window must be assigned before InitQuestions1, which reads Me.oWindow and returns
		''' early when it is Nothing.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Wraps a single answer, Exterior Aluminum Base Color. WindowInfo_WNPC596 below has the same
    ''' fields and the same lookup.
    ''' </summary>
    Private Class WindowInfo_WNPC595
		
		Public oWindow As AWindow
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        
#Region "InitQuestions"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' The window's Base Color group is tried first, and only a question still Nothing
            ' afterwards is passed to the parent search.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tempGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
            End If

            ' The answer is read from whichever source supplied the question, the window or its
            ' parent.
            If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPC595. A change to the question name in one class is
    ''' not shared with the other.
    ''' </summary>
    Private Class WindowInfo_WNPC596
		
		Public oWindow As AWindow
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        
#Region "InitQuestions"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' If this returns Nothing, Group1_BaseColor stays Nothing even when the parent search
            ' later finds the question.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tempGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
            End If

            If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' Construction has only two steps, storing the window and reading the one question, and
		''' the store must come first.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Reads the Sill Extension and Anodized Sill Extension answers from the Frame group, both as
    ''' answer names and not as numbers.
    ''' </summary>
    Private Class WindowInfo_WNPC597
		
		Public oWindow As AWindow
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillExtension As Question
        Public QV2_Frame_SillExtensionAnswer As String
        Public Q3_Frame_AnodizedSillExtension As Question
        Public QV3_Frame_AnodizedSillExtensionAnswer As String
        
#Region "InitQuestions"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' Both Frame questions come from one group lookup on the window.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_SillExtension = Group1_Frame.Questions("Sill Extension")
                Q3_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")
            End If
            
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                ' Sill Extension and Anodized Sill Extension are searched separately, so the
                ' parent may supply one while the window supplies the other.
                If Q2_Frame_SillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Sill Extension", tempGroup, Q2_Frame_SillExtension)
                If Q3_Frame_AnodizedSillExtension Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", tempGroup, Q3_Frame_AnodizedSillExtension)
            End If

            ' Either answer may remain Nothing on its own, depending on which question was found.
            If Not Q2_Frame_SillExtension Is Nothing Then
                QV2_Frame_SillExtensionAnswer = Q2_Frame_SillExtension.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_AnodizedSillExtension Is Nothing Then
                QV3_Frame_AnodizedSillExtensionAnswer = Q3_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' Only question answers are collected here, and no series ID is read.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Keeps only the window and its series ID, like WindowInfo_WNPC599 and WindowInfo_WNPC591.
    ''' </summary>
    Private Class WindowInfo_WNPC598
		
		Public oWindow As AWindow
		Public iSeriesID As Integer
        
#Region "Init_OtherFields"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
		''' <summary>
		''' iSeriesID is valid only because the window is assigned before InitOtherFields runs.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
			Me.InitOtherFields()
		end sub
    End Class
    
    ''' <summary>
    ''' Reads the Interior Aluminum Base Color answer from the Base Color group. The group name is
    ''' the one the exterior classes use, but the question name differs.
    ''' </summary>
    Private Class WindowInfo_WNPC585
		
		Public oWindow As AWindow
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_InteriorAluminumBaseColor As Question
        Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String
        
#Region "InitQuestions"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' A window whose Base Color group holds only the exterior question leaves the interior
            ' field Nothing here, and the parent search then decides the result.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                ' FindQuestion is asked for the interior question by group name and question name,
                ' using the same strings as the window lookup.
                If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tempGroup, Q2_BaseColor_InteriorAluminumBaseColor)
            End If

            If Not Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' Construction only stores the window and reads the single interior answer.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPC585 for the interior base color.
    ''' </summary>
    Private Class WindowInfo_WNPC586
		
		Public oWindow As AWindow
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_InteriorAluminumBaseColor As Question
        Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String
        
#Region "InitQuestions"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' The window's group is checked first, and the parent is consulted only when the
            ' window does not yield the question.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tempGroup, Q2_BaseColor_InteriorAluminumBaseColor)
            End If

            If Not Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' The window is stored first because InitQuestions1 reads Me.oWindow rather than the
		''' constructor argument.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Combines the series ID with the Exterior Aluminum Base Color answer.
    ''' </summary>
    Private Class WindowInfo_WNPC590
		
		Public oWindow As AWindow
		Public iSeriesID As Integer
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
        
#Region "Init_OtherFields"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
#Region "InitQuestions"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' This lookup does not depend on iSeriesID, so the series ID has no effect on which
            ' question is found.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If
            
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", tempGroup, Q2_BaseColor_ExteriorAluminumBaseColor)
            End If

            If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' InitOtherFields and InitQuestions1 write separate fields, so their order does not matter
		''' as long as oWindow is set before both.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
			Me.InitOtherFields()
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Combines the series ID with the Interior Aluminum Base Color answer.
    ''' </summary>
    Private Class WindowInfo_WNPC589
		
		Public oWindow As AWindow
		Public iSeriesID As Integer
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_InteriorAluminumBaseColor As Question
        Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String
        
#Region "Init_OtherFields"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
#Region "InitQuestions"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            ' As in the other Base Color classes, a missing group only sends the question to the
            ' parent search.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group1_BaseColor Is Nothing Then
                Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
            End If
            
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", tempGroup, Q2_BaseColor_InteriorAluminumBaseColor)
            End If

            If Not Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
                QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region

		''' <summary>
		''' Stores the window, then fills the series ID, then the interior answer.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
			Me.InitOtherFields()
            Me.InitQuestions1()
		end sub
    End Class
    
    ''' <summary>
    ''' Keeps only the window and its series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC591
		
		Public oWindow As AWindow
		Public iSeriesID As Integer
        
#Region "Init_OtherFields"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
			' A Nothing window leaves iSeriesID at 0, because InitOtherFields returns before
			' reading SeriesID.
			Me.InitOtherFields()
		end sub
    End Class
    
    ''' <summary>
    ''' Collects three Frame answers and one Base Color answer plus the series ID. One of the Frame
    ''' questions is read as a Single and not as an answer name.
    ''' </summary>
    Private Class WindowInfo_WNPC579
		
		Public oWindow As AWindow
		Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary>
        ''' This question is read through CurrentFloatValue instead of CurrentAnswerBackendName, so
        ''' its answer is kept in a Single field and not in a String.
        ''' </summary>
        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Starts at -1 so that a width never read can be told apart from one taken from the
        ''' question. For example, if no Custom Jamb Overall Width question exists on the window or
        ''' its parent, the field still holds -1.0 after construction.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single = -1.0F
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String
        
#Region "Init_OtherFields"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
#Region "InitQuestions"
        ''' <summary>
        ''' Resolves three Frame questions with one group lookup, then a parent search for each one
        ''' still Nothing, then reads two answer names and one float value.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
            End If
            ' Each of the three fallback calls is guarded on its own, so only the questions the
            ' window lacks go to the parent.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tempGroup, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", tempGroup, Q3_Frame_OtherJambExtensionWidth)
                ' Custom Jamb Overall Width uses the same group and question names on the parent
                ' as on the window.
                If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", tempGroup, Q4_Frame_CustomJambOverallWidthFreeNumeric)
            End If

            If Not Q2_Frame_JambWidth Is Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' Only a found question overwrites the -1 default, with whatever CurrentFloatValue
            ' returns. A missing question leaves -1 in place.
            If Not Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub
#End Region
#Region "InitQuestions"
        ''' <summary>
        ''' Reads the Base Color question from the Base Color group, separately from the Frame
        ''' lookup.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            
            Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group5_BaseColor Is Nothing Then
                ' The group and the question share the name Base Color, so the parent fallback
                ' below passes that string twice.
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions("Base Color")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q6_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tempGroup, Q6_BaseColor_BaseColor)
            End If

            ' QV6_BaseColor_BaseColorAnswer stays Nothing when neither the window nor its parent
            ' has the question.
            If Not Q6_BaseColor_BaseColor Is Nothing Then
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region
        
		''' <summary>
		''' Runs InitOtherFields, InitQuestions1 and InitQuestions2 in that order after storing the
		''' window. None of them reads fields set by another.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
            MyBase.New()
			Me.oWindow = oWindow
			Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
		end sub
    End Class
    
    Partial Private Class WindowInfo_WNPC578
		
		''' <summary>
		''' Declares the same fields as WindowInfo_WNPC579 and fills them the same way.
		''' </summary>
		Public oWindow As AWindow
		Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_OtherJambExtensionWidth As Question
        Public QV3_Frame_OtherJambExtensionWidthAnswer As String
        Public Q4_Frame_CustomJambOverallWidthFreeNumeric As Question
        ''' <summary>
        ''' Declared without an initializer, so it starts at 0 and not at the -1 used by
        ''' WindowInfo_WNPC579. When the question is not found, 0 remains and cannot be told apart
        ''' from a read value of 0.
        ''' </summary>
        Public QV4_Frame_CustomJambOverallWidthFloatValue As Single
        Public Group5_BaseColor As QuestionGroup
        Public Q6_BaseColor_BaseColor As Question
        Public QV6_BaseColor_BaseColorAnswer As String
        
#Region "Init_OtherFields"
        ''' <summary>
        ''' Copies SeriesID into iSeriesID when a window is present; otherwise the field stays 0.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
#End Region
        
#Region "InitQuestions"
        ''' <summary>
        ''' Performs the same three-question Frame lookup as WindowInfo_WNPC579.InitQuestions1,
        ''' filling this class's Frame fields.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q4_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")
            End If
            ' Questions the window's Frame group lacked are searched on the parent window, one
            ' guarded call each.
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", tempGroup, Q2_Frame_JambWidth)
                If Q3_Frame_OtherJambExtensionWidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", tempGroup, Q3_Frame_OtherJambExtensionWidth)
                If Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", tempGroup, Q4_Frame_CustomJambOverallWidthFreeNumeric)
            End If

            If Not Q2_Frame_JambWidth Is Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_OtherJambExtensionWidth Is Nothing Then
                QV3_Frame_OtherJambExtensionWidthAnswer = Q3_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            ' Overwrites the zero default only when the question was found, so a missing question
            ' leaves 0 here.
            If Not Q4_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                QV4_Frame_CustomJambOverallWidthFloatValue = Q4_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub
#End Region
#Region "InitQuestions"
        ''' <summary>
        ''' Performs the same Base Color lookup as WindowInfo_WNPC579.InitQuestions2.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            
            Group5_BaseColor = oWindow.QuestionGroups("Base Color")
            If Not Group5_BaseColor Is Nothing Then
                Q6_BaseColor_BaseColor = Group5_BaseColor.Questions("Base Color")
            End If
            If (Not oWindow.ParentWindow Is Nothing) Then
                ' no question group current defined, so we look at window level
                Dim tempGroup As QuestionGroup = Nothing
                ' The group and the question share the name Base Color, so the same string is
                ' passed for both arguments.
                If Q6_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", tempGroup, Q6_BaseColor_BaseColor)
            End If

            ' The answer name is copied once, and later changes to the question are not reflected
            ' in this string.
            If Not Q6_BaseColor_BaseColor Is Nothing Then
                QV6_BaseColor_BaseColorAnswer = Q6_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub
#End Region
        
    End Class
    
End Class
