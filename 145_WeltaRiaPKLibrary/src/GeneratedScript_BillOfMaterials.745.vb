' Holds per-window snapshot classes nested in the bill-of-materials script class. Each constructor
' stores the given window, then calls its initializers in a fixed sequence. InitOtherFields copies
' the series ID, and in some classes the product type fields, off the window. Each InitQuestionsN
' resolves the named questions of one question group and copies their current backend answer names
' into string fields. A question is looked up first in the window's own group, and through the
' parent window's FindQuestion only if it is still Nothing and a parent exists; a Nothing window
' leaves every field at its default.
Option Strict Off
Option Explicit On

Imports ZALDETIA.BusinessLogic
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services
Imports ZALDETIA.Data
Imports ZALDETIA.Services.Data
Imports ZALDETIA.DataServices
Imports WeltaRia
Imports PKUtilities.MiscUtilities
Imports PKUtilities.Services
Imports ZALDETIA.Framework.FXControls

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits Global.WeltaRia.PKLibrary.NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPC411
        
        ''' <summary>
        ''' Resolves the Luma Frame Vintage question and keeps a copy of its answer. The local group
        ''' lookup runs first, so a question on this window wins over one the parent could supply.
        ''' </summary>
        <JitInPKCachingAttribute()>  _
        Private Sub InitQuestions1()
			
			' The constructor calls this even when it was given Nothing; without this guard,
			' reading oWindow.QuestionGroups would throw a NullReferenceException.
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Frame"
			Group1_Frame = oWindow.QuestionGroups("Frame")
			' A missing group leaves the question Nothing, which sends resolution to the parent
			' fallback below.
			If (Not Group1_Frame Is Nothing) Then
				Q2_Frame_LumaFrameVintage = Group1_Frame.Questions("Luma Frame Vintage")
			End If
			' The fallback runs only when a parent exists. A top-level window with no local
			' question ends with both the question and its answer Nothing.
			If (Not oWindow.ParentWindow Is Nothing) Then
				' FindQuestion also yields the group it found the question in. That output is
				' discarded here, so Group1_Frame stays Nothing even when the parent supplies the
				' question.
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_Frame_LumaFrameVintage Is Nothing) Then
				    ' Example: for a window with no Frame group whose parent has one, Group1_Frame
				    ' ends Nothing, Q2 refers to the parent's question and QV2 holds that
				    ' question's answer.
				    oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", dontcare, Q2_Frame_LumaFrameVintage)
				End If
			End If
			
			' The answer is copied as a string at this moment; a later change to the question's
			' answer does not reach QV2 unless this method runs again.
			If Not Q2_Frame_LumaFrameVintage Is Nothing Then
				QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName
			End If
		End Sub
		
        ''' <summary>
        ''' All lookup work happens here, once per instance, so the object reflects the window as it
        ''' was at construction.
        ''' </summary>
        <JitInPKCachingAttribute()>  _
        Public Sub New(ByVal oWindow As AWindow)
			' This assignment must come before both calls, because each initializer reads this
			' field and returns early while it is Nothing.
			Me.oWindow = oWindow
			InitOtherFields
			InitQuestions1
		End Sub
	End Class
    
	''' <summary>
	''' This class has the same one-question Frame snapshot as WNPC411, with its own copy of the
	''' fields and lookup strings. An edit to one class's strings does not carry over to the others.
	''' </summary>
	Private Class WindowInfo_WNPC412
		Public oWindow As AWindow
		''' <summary>
		''' The series ID stays 0 when the window is Nothing, so a 0 here can't be told apart from a
		''' window whose series ID really is 0.
		''' </summary>
		Public iSeriesID As Integer
		
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_LumaFrameVintage As Question
		Public QV2_Frame_LumaFrameVintageAnswer As String
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Frame"
			Group1_Frame = oWindow.QuestionGroups("Frame")
			If (Not Group1_Frame Is Nothing) Then
				Q2_Frame_LumaFrameVintage = Group1_Frame.Questions("Luma Frame Vintage")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_Frame_LumaFrameVintage Is Nothing) Then
				    ' The question field is passed in so that FindQuestion can fill it. The check
				    ' that follows relies on that write-back.
				    oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", dontcare, Q2_Frame_LumaFrameVintage)
				End If
			End If
			
			If Not Q2_Frame_LumaFrameVintage Is Nothing Then
				QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
			InitQuestions1
		End Sub
	End Class
    
	''' <summary>
	''' This class has the same shape as WNPC412: the series ID plus the Frame / Luma Frame Vintage
	''' answer.
	''' </summary>
	Private Class WindowInfo_WNPC410
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_LumaFrameVintage As Question
		Public QV2_Frame_LumaFrameVintageAnswer As String
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Frame"
			Group1_Frame = oWindow.QuestionGroups("Frame")
			If (Not Group1_Frame Is Nothing) Then
				Q2_Frame_LumaFrameVintage = Group1_Frame.Questions("Luma Frame Vintage")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_Frame_LumaFrameVintage Is Nothing) Then
				    oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", dontcare, Q2_Frame_LumaFrameVintage)
				End If
			End If
			
			' QV2 stays Nothing, not an empty string, when no question was found. VB's = operator
			' treats Nothing as equal to "", but calling a member such as Length on it throws.
			If Not Q2_Frame_LumaFrameVintage Is Nothing Then
				QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
			InitQuestions1
		End Sub
	End Class
    
	''' <summary>
	''' This class carries only the window and its series ID. No questions are resolved, so the
	''' constructor calls just InitOtherFields.
	''' </summary>
	Private Class WindowInfo_WNPC432
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
		End Sub
	End Class
    
	''' <summary>
	''' Series-ID-only snapshot, like WNPC432.
	''' </summary>
	Private Class WindowInfo_WNPC431
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
		End Sub
	End Class
    
	''' <summary>
	''' Series-ID-only snapshot; the window reference is kept alongside it.
	''' </summary>
	Private Class WindowInfo_WNPC433
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
		End Sub
	End Class
    
	''' <summary>
	''' Another series-ID-only snapshot with the same null-window behaviour: iSeriesID stays 0.
	''' </summary>
	Private Class WindowInfo_WNPC436
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
		End Sub
	End Class
    
	''' <summary>
	''' Keeps a copy of the Exterior Aluminum Base Color answer from the Base Color group, plus the
	''' series ID.
	''' </summary>
	Private Class WindowInfo_WNPC408
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
		
		<JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Base Color"
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If (Not Group1_BaseColor Is Nothing) Then
				Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then
					' The group and question names passed here must stay in step with those in the
					' local lookup above; otherwise the two paths would resolve different
					' questions.
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", dontcare, Q2_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			
			If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
				QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	
	''' <summary>
	''' Covers two groups, Frame and Screen. Each group is resolved by its own InitQuestionsN, so a
	''' missing group affects only its own fields.
	''' </summary>
	Private Class WindowInfo_WNPC414
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		Public Group1_Frame As QuestionGroup
		Public Q2_Frame_LumaFrameVintage As Question
		Public QV2_Frame_LumaFrameVintageAnswer As String
		Public Group3_Screen As QuestionGroup
		Public Q4_Screen_ScreenOption As Question
		Public QV4_Screen_ScreenOptionAnswer As String
		Public Q5_Screen_ScreenSide As Question
		Public QV5_Screen_ScreenSideAnswer As String
		
		<JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Frame"
			Group1_Frame = oWindow.QuestionGroups("Frame")
			If (Not Group1_Frame Is Nothing) Then
				Q2_Frame_LumaFrameVintage = Group1_Frame.Questions("Luma Frame Vintage")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_Frame_LumaFrameVintage Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", dontcare, Q2_Frame_LumaFrameVintage)
				End If
			End If
			
			If Not Q2_Frame_LumaFrameVintage Is Nothing Then
				QV2_Frame_LumaFrameVintageAnswer = Q2_Frame_LumaFrameVintage.CurrentAnswerBackendName
			End If
		End Sub
		
		''' <summary>
		''' Both Screen questions come from one group lookup. If the group is missing, each question
		''' falls back to the parent on its own.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Private Sub InitQuestions2()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Screen"
			Group3_Screen = oWindow.QuestionGroups("Screen")
			If (Not Group3_Screen Is Nothing) Then
				Q4_Screen_ScreenOption = Group3_Screen.Questions("Screen Option")
				Q5_Screen_ScreenSide = Group3_Screen.Questions("Screen Side")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				' One discarded group variable serves both parent searches, since neither group
				' result is used.
				Dim dontcare As QuestionGroup = Nothing
				If (Q4_Screen_ScreenOption Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", dontcare, Q4_Screen_ScreenOption)
				End If
				' This is checked separately from Screen Option. When the local group has Screen
				' Option but lacks Screen Side, Side comes from the parent while Option stays
				' local, so the two answers can come from different windows.
				If (Q5_Screen_ScreenSide Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", dontcare, Q5_Screen_ScreenSide)
				End If
			End If
			
			' An answer is copied only for a resolved question, so one QV field can be set while
			' the other stays Nothing.
			If Not Q4_Screen_ScreenOption Is Nothing Then
				QV4_Screen_ScreenOptionAnswer = Q4_Screen_ScreenOption.CurrentAnswerBackendName
			End If
			If Not Q5_Screen_ScreenSide Is Nothing Then
				QV5_Screen_ScreenSideAnswer = Q5_Screen_ScreenSide.CurrentAnswerBackendName
			End If
		End Sub
		
		''' <summary>
		''' The initializers write separate fields, so their order among themselves does not change
		''' the result. All of them still need oWindow to be set first.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class
	
	''' <summary>
	''' Same Exterior Aluminum Base Color snapshot as WNPC408.
	''' </summary>
	Private Class WindowInfo_WNPC427
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
		
		<JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Base Color"
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If (Not Group1_BaseColor Is Nothing) Then
				Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", dontcare, Q2_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			
			If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
				QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
			InitQuestions1()
		End Sub
	End Class
	
	''' <summary>
	''' Series-ID-only snapshot.
	''' </summary>
	Private Class WindowInfo_WNPC425
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
	
	''' <summary>
	''' Series-ID-only snapshot; the constructor runs just InitOtherFields.
	''' </summary>
	Private Class WindowInfo_WNPC426
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields()
		End Sub
	End Class
	
	''' <summary>
	''' Holds no series ID. Its constructor runs only the Hardware / Lock Type lookup, so the window
	''' reference and that answer are all it captures.
	''' </summary>
	Private Class WindowInfo_WNPC424
		Public oWindow As AWindow
		
		Public Group1_Hardware As QuestionGroup
		Public Q2_Hardware_LockType As Question
		Public QV2_Hardware_LockTypeAnswer As String
		
		
		<JitInPKCachingAttribute()> _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Hardware"
			Group1_Hardware = oWindow.QuestionGroups("Hardware")
			If (Not Group1_Hardware Is Nothing) Then
				Q2_Hardware_LockType = Group1_Hardware.Questions("Lock Type")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_Hardware_LockType Is Nothing) Then
					' If neither the local group nor the parent resolves Lock Type,
					' QV2_Hardware_LockTypeAnswer stays Nothing.
					oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", dontcare, Q2_Hardware_LockType)
				End If
			End If
			
			If Not Q2_Hardware_LockType Is Nothing Then
				QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()> _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitQuestions1()
		End Sub
	End Class
	
	''' <summary>
	''' Series-ID-only snapshot.
	''' </summary>
	Private Class WindowInfo_WNPC423
		Public oWindow As AWindow
		Public iSeriesID As Integer
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
		End Sub
	End Class
	
	''' <summary>
	''' Keeps the series ID, the product type and three answers: Base Color, Garden Door Model and
	''' Hardware Lock Type. It also carries three Boolean flag pairs.
	''' </summary>
	Private Class WindowInfo_WNPC421
		Public oWindow As AWindow
		Public iSeriesID As Integer
		''' <summary>
		''' Explicitly set to the enum value 0, which is also its default. It keeps that value when
		''' the window is Nothing.
		''' </summary>
		Public iPType As ProductTypes = CType(0,ProductTypes)
		''' <summary>
		''' Each CFNotSet_ flag starts True and each matching CF_ flag starts False; no code in this
		''' class changes them.
		''' </summary>
		Public CFNotSet_AcI1038CRen As Boolean = True
		Public CF_AcI1038CRen As Boolean
		Public CFNotSet_AcI821Cfx As Boolean = True
		Public CF_AcI821Cfx As Boolean
		Public CFNotSet_AcI631Cmo As Boolean = True
		Public CF_AcI631Cmo As Boolean
		
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_BaseColor As Question
		Public QV2_BaseColor_BaseColorAnswer As String
		Public Group3_Garden As QuestionGroup
		Public Q4_Garden_DoorModel As Question
		Public QV4_Garden_DoorModelAnswer As String
		Public Group5_Hardware As QuestionGroup
		Public Q6_Hardware_LockType As Question
		Public QV6_Hardware_LockTypeAnswer As String
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
			
			' The product type is read only after the null guard, so a Nothing window leaves
			' iPType at its initializer value.
			iPType = oWindow.ProductType
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Base Color"
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If (Not Group1_BaseColor Is Nothing) Then
				' Here the group and the question share the name Base Color. Both strings are
				' still needed, one for each lookup level.
				Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_BaseColor_BaseColor Is Nothing) Then
				    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", dontcare, Q2_BaseColor_BaseColor)
				End If
			End If
			
			If Not Q2_BaseColor_BaseColor Is Nothing Then
				QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions2()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Garden"
			Group3_Garden = oWindow.QuestionGroups("Garden")
			If (Not Group3_Garden Is Nothing) Then
				Q4_Garden_DoorModel = Group3_Garden.Questions("Door Model")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q4_Garden_DoorModel Is Nothing) Then
				    ' Door Model is searched for in the parent under the Garden group name, the
				    ' same pair as the local lookup.
				    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", dontcare, Q4_Garden_DoorModel)
				End If
			End If
			
			If Not Q4_Garden_DoorModel Is Nothing Then
				QV4_Garden_DoorModelAnswer = Q4_Garden_DoorModel.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions3()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Hardware"
			Group5_Hardware = oWindow.QuestionGroups("Hardware")
			If (Not Group5_Hardware Is Nothing) Then
				Q6_Hardware_LockType = Group5_Hardware.Questions("Lock Type")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q6_Hardware_LockType Is Nothing) Then
				    ' Same Lock Type fallback as in WNPC424, but the result goes into Q6, which
				    ' sits in this class's numbering.
				    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", dontcare, Q6_Hardware_LockType)
				End If
			End If
			
			If Not Q6_Hardware_LockType Is Nothing Then
				QV6_Hardware_LockTypeAnswer = Q6_Hardware_LockType.CurrentAnswerBackendName
			End If
		End Sub
		
		''' <summary>
		''' Each of the three question initializers handles one group. A missing group or parent
		''' affects only that initializer's fields.
		''' </summary>
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
			InitQuestions1
			InitQuestions2
			InitQuestions3
		End Sub
	End Class
    
	''' <summary>
	''' Reads both ProductType and BaseProductType, then keeps copies of answers from three groups:
	''' Base Color (interior), Screen and Frame.
	''' </summary>
	Private Class WindowInfo_WNPC406
		Public oWindow As AWindow
		Public iSeriesID As Integer
		Public iPType As ProductTypes = CType(0,ProductTypes)
		Public iBasePType As ProductTypes = CType(0,ProductTypes)
		
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_InteriorAluminumBaseColor As Question
		Public QV2_BaseColor_InteriorAluminumBaseColorAnswer As String
		Public Group3_Screen As QuestionGroup
		Public Q4_Screen_ScreenSide As Question
		Public QV4_Screen_ScreenSideAnswer As String
		Public Q5_Screen_ScreenOption As Question
		Public QV5_Screen_ScreenOptionAnswer As String
		Public Group6_Frame As QuestionGroup
		Public Q7_Frame_LumaFrameVintage As Question
		Public QV7_Frame_LumaFrameVintageAnswer As String
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitOtherFields()
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
			
			iPType = oWindow.ProductType
			' Both product types are read on the same guarded path, so they are either both taken
			' from the window or both left at 0.
			iBasePType = oWindow.BaseProductType
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Base Color"
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If (Not Group1_BaseColor Is Nothing) Then
				Q2_BaseColor_InteriorAluminumBaseColor = Group1_BaseColor.Questions("Interior Aluminum Base Color")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_BaseColor_InteriorAluminumBaseColor Is Nothing) Then
				    oWindow.ParentWindow.FindQuestion("Base Color", "Interior Aluminum Base Color", dontcare, Q2_BaseColor_InteriorAluminumBaseColor)
				End If
			End If
			
			If Not Q2_BaseColor_InteriorAluminumBaseColor Is Nothing Then
				QV2_BaseColor_InteriorAluminumBaseColorAnswer = Q2_BaseColor_InteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions2()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Screen"
			Group3_Screen = oWindow.QuestionGroups("Screen")
			If (Not Group3_Screen Is Nothing) Then
				' Screen Side is looked up before Screen Option, the reverse of WNPC414. Each goes
				' into its own field, so the order does not affect the values.
				Q4_Screen_ScreenSide = Group3_Screen.Questions("Screen Side")
				Q5_Screen_ScreenOption = Group3_Screen.Questions("Screen Option")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q4_Screen_ScreenSide Is Nothing) Then
				    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", dontcare, Q4_Screen_ScreenSide)
				End If
				If (Q5_Screen_ScreenOption Is Nothing) Then
				    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", dontcare, Q5_Screen_ScreenOption)
				End If
			End If
			
			If Not Q4_Screen_ScreenSide Is Nothing Then
				QV4_Screen_ScreenSideAnswer = Q4_Screen_ScreenSide.CurrentAnswerBackendName
			End If
			If Not Q5_Screen_ScreenOption Is Nothing Then
				QV5_Screen_ScreenOptionAnswer = Q5_Screen_ScreenOption.CurrentAnswerBackendName
			End If
		End Sub
		
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions3()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Frame"
			Group6_Frame = oWindow.QuestionGroups("Frame")
			If (Not Group6_Frame Is Nothing) Then
				Q7_Frame_LumaFrameVintage = Group6_Frame.Questions("Luma Frame Vintage")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q7_Frame_LumaFrameVintage Is Nothing) Then
				    ' The Frame question reaches the parent only when the local Frame group or its
				    ' question is absent.
				    oWindow.ParentWindow.FindQuestion("Frame", "Luma Frame Vintage", dontcare, Q7_Frame_LumaFrameVintage)
				End If
			End If
			
			If Not Q7_Frame_LumaFrameVintage Is Nothing Then
				QV7_Frame_LumaFrameVintageAnswer = Q7_Frame_LumaFrameVintage.CurrentAnswerBackendName
			End If
		End Sub
		
		''' <summary>
		''' The same initialization sequence as WNPC421, but this class also copies BaseProductType.
		''' </summary>
		<JitInPKCachingAttribute()>  _
		Public Sub New(ByVal oWindow As AWindow)
			Me.oWindow = oWindow
			InitOtherFields
			InitQuestions1
			InitQuestions2
			InitQuestions3
		End Sub
	End Class
    
	Partial Private Class WindowInfo_WNPC407
		Public oWindow As AWindow
		Public iSeriesID As Integer
		''' <summary>
		''' Unlike WNPC406, this field has no initializer, but an enum field still defaults to its 0
		''' value.
		''' </summary>
		Public iPType As ProductTypes
		Public iBasePType As ProductTypes
		
		Public Group1_BaseColor As QuestionGroup
		Public Q2_BaseColor_ExteriorAluminumBaseColor As Question
		Public QV2_BaseColor_ExteriorAluminumBaseColorAnswer As String
		Public Group3_Screen As QuestionGroup
		Public Q4_Screen_ScreenSide As Question
		Public QV4_Screen_ScreenSideAnswer As String
		Public Q5_Screen_LumaScreenConfiguration As Question
		Public QV5_Screen_LumaScreenConfigurationAnswer As String
		Public Q6_Screen_ScreenOption As Question
		Public QV6_Screen_ScreenOptionAnswer As String
		Public Group7_Frame As QuestionGroup
		Public Q8_Frame_LumaFrameVintage As Question
		Public QV8_Frame_LumaFrameVintageAnswer As String
		
		''' <summary>
		''' Copies the series ID and both product types once the window is known to be non-Nothing.
		''' </summary>
		<JitInPKCachingAttribute()> _
		Private Sub InitOtherFields()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			iSeriesID = oWindow.SeriesID
			iPType = oWindow.ProductType
			iBasePType = oWindow.BaseProductType
		End Sub
		
		''' <summary>
		''' Resolves Exterior Aluminum Base Color locally first, then through the parent window when
		''' one exists.
		''' </summary>
		<JitInPKCachingAttribute()>  _
		Private Sub InitQuestions1()
			
			If (oWindow Is Nothing) Then
				Return
			End If
			
			'Questions for Question Group "Base Color"
			Group1_BaseColor = oWindow.QuestionGroups("Base Color")
			If (Not Group1_BaseColor Is Nothing) Then
				Q2_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
			End If
			If (Not oWindow.ParentWindow Is Nothing) Then
				Dim dontcare As QuestionGroup = Nothing
				If (Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing) Then
					oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", dontcare, Q2_BaseColor_ExteriorAluminumBaseColor)
				End If
			End If
			
			' QV2_BaseColor_ExteriorAluminumBaseColorAnswer keeps Nothing when neither lookup
			' finds the question.
			If Not Q2_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
				QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Q2_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
			End If
		End Sub
		
	End Class
	
End Class
