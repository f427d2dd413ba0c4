' Applies two question-filtering rules to one window's question set, hiding hardware color
' questions or single answer choices depending on the paint answer held in winProps. R87407 hides
' the Lock Color question outright and then, by paint answer, hides the White, Brown and Black
' choices of the Luma exterior and/or interior handle color questions. R87408 hides both Luma
' handle color questions outright and, for an unpainted or unanswered finish, hides the
' Luma-prefixed Lock Color choices. Every hiding step checks its question for Nothing first. Each
' step is recorded in QA script history only when the app config allows it.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ZALDETIA.DataObjects
Imports WeltaRia
Imports WeltaRia.CommonLibrary
Imports WeltaRia.CommonLibrary.EnumFiles
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Reads and changes only winProps. Because each step re-tests its own question for Nothing, a
    ''' window without one of these questions just skips that step and still runs the others.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R87407(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
 'If 
      If ((True) _
          AndAlso (winProps.Q328_Hardware_LockColor IsNot Nothing)) Then
          ' Lock Color is hidden whatever the paint answer is. The True in the condition is
          ' constant, so only the Nothing test decides.
          winProps.Q328_Hardware_LockColor.Visible = False
 
 ' The config flag gates only the history entry; the question is hidden either way.
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        ' A whole-question change is logged with an empty answer string, while
                        ' answer-level changes below pass the answer's name.
                        SharedLibrary.AddQAScriptHistory(87400, "Hardware", "Lock Color", "", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
      
       
       'If is 
     If  winProps.QV325_ColorFinish_PaintAnswer = "No" OrElse 
     winProps.QV325_ColorFinish_PaintAnswer = "Unanswered" OrElse 
     winProps.QV325_ColorFinish_PaintAnswer = "Interior" Then 
 'If 
      If ((True) _
          AndAlso (winProps.Q337_Hardware_LumaExteriorHandleColor IsNot Nothing)) Then
          ' This block runs for "No", "Unanswered" or "Interior", and the interior block runs for
          ' "No", "Unanswered" or "Exterior". So "No" hides all six handle choices, "Interior"
          ' hides only the three exterior ones, "Exterior" only the three interior ones, and any
          ' other value hides none.
          winProps.Q337_Hardware_LumaExteriorHandleColor.Answers.SetVisible( False, "White" )
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87401, "Hardware", "Luma Exterior Handle Color", "White", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
       'If 
      If ((True) _
          AndAlso (winProps.Q337_Hardware_LumaExteriorHandleColor IsNot Nothing)) Then
          ' SetVisible takes the choice's display text, so the string must match the answer name
          ' exactly.
          winProps.Q337_Hardware_LumaExteriorHandleColor.Answers.SetVisible( False, "Brown" )
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87402, "Hardware", "Luma Exterior Handle Color", "Brown", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
       'If 
      If ((True) _
          AndAlso (winProps.Q337_Hardware_LumaExteriorHandleColor IsNot Nothing)) Then
          ' Each colour gets its own guarded block, so each hidden choice produces its own history
          ' entry.
          winProps.Q337_Hardware_LumaExteriorHandleColor.Answers.SetVisible( False, "Black" )
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87403, "Hardware", "Luma Exterior Handle Color", "Black", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
    
End If 

      
       'If is 
     If  winProps.QV325_ColorFinish_PaintAnswer = "No" OrElse 
     winProps.QV325_ColorFinish_PaintAnswer = "Unanswered" OrElse 
     winProps.QV325_ColorFinish_PaintAnswer = "Exterior" Then 
 'If 
      If ((True) _
          AndAlso (winProps.Q338_Hardware_LumaInteriorHandleColor IsNot Nothing)) Then
          ' Paint answer "Exterior" reaches this block but skips the exterior one, so exterior
          ' handle colours stay selectable.
          winProps.Q338_Hardware_LumaInteriorHandleColor.Answers.SetVisible( False, "White" )
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87404, "Hardware", "Luma Interior Handle Color", "White", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
       'If 
      If ((True) _
          AndAlso (winProps.Q338_Hardware_LumaInteriorHandleColor IsNot Nothing)) Then
          winProps.Q338_Hardware_LumaInteriorHandleColor.Answers.SetVisible( False, "Brown" )
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87405, "Hardware", "Luma Interior Handle Color", "Brown", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
       'If 
      If ((True) _
          AndAlso (winProps.Q338_Hardware_LumaInteriorHandleColor IsNot Nothing)) Then
          ' The last interior choice is hidden here, so all three listed colours are removed for
          ' the qualifying paint answers.
          winProps.Q338_Hardware_LumaInteriorHandleColor.Answers.SetVisible( False, "Black" )
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87406, "Hardware", "Luma Interior Handle Color", "Black", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
    
End If 

    End Sub

    ''' <summary>
    ''' Hides the Luma handle color questions whole, whatever the paint answer. For an unpainted or
    ''' unanswered finish it also hides the Luma choices of Lock Color.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R87408(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
 'If 
      If ((True) _
          AndAlso (winProps.Q337_Hardware_LumaExteriorHandleColor IsNot Nothing)) Then
          winProps.Q337_Hardware_LumaExteriorHandleColor.Visible = False
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87397, "Hardware", "Luma Exterior Handle Color", "", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
       'If 
      If ((True) _
          AndAlso (winProps.Q338_Hardware_LumaInteriorHandleColor IsNot Nothing)) Then
          ' Hiding the question itself makes any answer-level filtering of it from R87407
          ' irrelevant while it stays hidden.
          winProps.Q338_Hardware_LumaInteriorHandleColor.Visible = False
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87399, "Hardware", "Luma Interior Handle Color", "", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
    
     
       'If is 
     If  winProps.QV325_ColorFinish_PaintAnswer = "No" OrElse 
     winProps.QV325_ColorFinish_PaintAnswer = "Unanswered" Then 
 'If 
      If ((True) _
          AndAlso (winProps.Q328_Hardware_LockColor IsNot Nothing)) Then
          ' Reached only for "No" or "Unanswered"; "Interior" and "Exterior" leave the Luma lock
          ' colours visible. Unlike R87407, this method keeps the Lock Color question itself
          ' visible.
          winProps.Q328_Hardware_LockColor.Answers.SetVisible( False, "Luma White" )
 
 ' History is written after the hide, so a disabled flag changes the log only, not the filtering.
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87413, "Hardware", "Lock Color", "Luma White", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
       'If 
      If ((True) _
          AndAlso (winProps.Q328_Hardware_LockColor IsNot Nothing)) Then
          winProps.Q328_Hardware_LockColor.Answers.SetVisible( False, "Luma Brown" )
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87414, "Hardware", "Lock Color", "Luma Brown", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
       'If 
      If ((True) _
          AndAlso (winProps.Q328_Hardware_LockColor IsNot Nothing)) Then
          ' The three Luma choices are removed one by one, so a missing choice name affects only
          ' its own step.
          winProps.Q328_Hardware_LockColor.Answers.SetVisible( False, "Luma Black" )
 
 If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87415, "Hardware", "Lock Color", "Luma Black", SharedLibrary.QAHistoryActions.Program_Change, "", winProps.oWindow)
                    End If 
      
      End If
     '...end if
    
End If 

    End Sub

End Class
