' Keeps this drawing parametric's properties and its assigned ParadigmPlus dimensions, questions
' and other items in step, in both directions. The SyncTo methods push a property into a dimension
' by setting its value or choosing a matching answer, always marked as answered by ObjectCoded.
' SyncFromAssigned walks the PropertyToDimension, PropertyToQuestion and PropertyToOther maps and
' the oPropertyToDrawing list, and pulls a value back for each entry whose IsSyncRequired check
' returns True. Each WithEvent wrapper first calls an OnSyncing hook and skips the default
' handling when that hook returns True. When HistoryEnabled is set, most cases log the old and new
' values before they change anything.
Imports System.ComponentModel
Imports ZALDETIA.CommonLibrary

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements INotifyPropertyChanged

#Region "Properties"

    ''' <summary>
    ''' Chooses the action by exact property name, spaces included, as in "Hold Width". A name not
    ''' listed here does nothing. Each logged entry records the dimension's current value as the old
    ''' value and the property as the new value.
    ''' </summary>
    Protected Overridable Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As ParadigmPlus.Dimension)

        Select Case PropertyName

            Case "Width"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), Width.ToString, "SyncToAssignedDimension"))
                End If
                ' The value written is the span between two Single endpoints, CSng(StartX + Width)
                ' - CSng(StartX), and not CSng(Width) alone. When StartX is large, rounding each
                ' endpoint to Single can make the result differ slightly from Width.
                TargetDimension.SetValueAndAnsweredBy(CSng(Me.StartX + Me.Width) - CSng(Me.StartX), AnsweredBy.ObjectCoded)

            Case "Height"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), Height.ToString, "SyncToAssignedDimension"))
                End If
                ' Works like Width, using the rounded span from StartY to StartY + Height.
                TargetDimension.SetValueAndAnsweredBy(CSng(Me.StartY + Me.Height) - CSng(Me.StartY), AnsweredBy.ObjectCoded)

            Case "ShortSide"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), ShortSide.ToString, "SyncToAssignedDimension"))
                End If
                ' The remaining numeric cases convert the Double property straight to Single, so
                ' any precision beyond Single is lost in the dimension.
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.ShortSide), AnsweredBy.ObjectCoded)

            Case "HeadLength"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), HeadLength.ToString, "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.HeadLength), AnsweredBy.ObjectCoded)

            Case "Radius"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), Radius.ToString, "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.Radius), AnsweredBy.ObjectCoded)

            Case "MinorRadius"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), MinorRadius.ToString, "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.MinorRadius), AnsweredBy.ObjectCoded)

            Case "MajorRadius"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), MajorRadius.ToString, "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.MajorRadius), AnsweredBy.ObjectCoded)

            Case "XAxis"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), XAxis.ToString, "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.XAxis), AnsweredBy.ObjectCoded)

            Case "YAxis"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.Value.ToString(), YAxis.ToString, "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.YAxis), AnsweredBy.ObjectCoded)

            Case "Facing"

                ' Each Facing value picks the answer whose key matches the enum name. When the
                ' dimension has no such answer, the dimension is left unchanged and no log entry
                ' is written. A Facing value not listed here does nothing.
                Select Case Me.Facing
                    Case FacingTypes.Left
                        Dim iAnswer As Answer = TargetDimension.Answers.Item("Left")
                        If iAnswer IsNot Nothing Then
                            If Me.HistoryEnabled Then
                                ' For Facing, the backend name of the current answer is logged as
                                ' the old value, because the dimension holds a choice rather than
                                ' a number.
                                Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.CurrentAnswerBackendName, Me.Facing.ToString(), "SyncToAssignedDimension"))
                            End If
                            TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                        End If

                    Case FacingTypes.Right
                        Dim iAnswer As Answer = TargetDimension.Answers.Item("Right")
                        If iAnswer IsNot Nothing Then
                            If Me.HistoryEnabled Then
                                Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.CurrentAnswerBackendName, Me.Facing.ToString(), "SyncToAssignedDimension"))
                            End If
                            TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                        End If

                    Case FacingTypes.NotSupported
                        Dim iAnswer As Answer = TargetDimension.Answers.Item("NotSupported")
                        If iAnswer IsNot Nothing Then
                            If Me.HistoryEnabled Then
                                Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, TargetDimension.CurrentAnswerBackendName, Me.Facing.ToString(), "SyncToAssignedDimension"))
                            End If
                            TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                        End If

                End Select
            ' Maps the width measurement's sizing method to the answer "No", "Yes - Fixed" or "Yes
            ' - Proportional". It does nothing when no width measurement info exists or the
            ' matching answer is missing. This case writes no log entry.
            Case "Hold Width"
                If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) = True Then
                    Dim oMeasurementInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                    Select Case oMeasurementInfo.SizingMethod
                        Case MeasurementSizingMethods.Standard
                            Dim iAnswer As Answer = TargetDimension.Answers.Item("No")
                            If iAnswer IsNot Nothing Then
                                TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                            End If

                        Case MeasurementSizingMethods.Fixed
                            Dim iAnswer As Answer = TargetDimension.Answers.Item("Yes - Fixed")
                            If iAnswer IsNot Nothing Then
                                TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                            End If

                        Case MeasurementSizingMethods.Proportional
                            Dim iAnswer As Answer = TargetDimension.Answers.Item("Yes - Proportional")
                            If iAnswer IsNot Nothing Then
                                TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                            End If

                    End Select
                End If
            ' The height counterpart of "Hold Width", using the height measurement info.
            Case "Hold Height"
                If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) = True Then
                    Dim oMeasurementInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                    Select Case oMeasurementInfo.SizingMethod
                        Case MeasurementSizingMethods.Standard
                            Dim iAnswer As Answer = TargetDimension.Answers.Item("No")
                            If iAnswer IsNot Nothing Then
                                TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                            End If

                        Case MeasurementSizingMethods.Fixed
                            Dim iAnswer As Answer = TargetDimension.Answers.Item("Yes - Fixed")
                            If iAnswer IsNot Nothing Then
                                TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                            End If

                        Case MeasurementSizingMethods.Proportional
                            Dim iAnswer As Answer = TargetDimension.Answers.Item("Yes - Proportional")
                            If iAnswer IsNot Nothing Then
                                TargetDimension.SetCurrentAnswerAndAnsweredBy(iAnswer, ParadigmPlus.AnsweredBy.ObjectCoded)
                            End If

                    End Select
                End If
            ' Shape is pushed only when AssignedType is WindowGroup. Any other assigned type
            ' leaves the dimension untouched.
            Case "Shape"
                ' A few of the packages may want to sync shape so it is important for the sync routine to 
                ' access the shapes distinct to the assigned dimension. 
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.WindowGroup
                        ' Picks the first answer whose BackendName equals the enum's name. When no
                        ' answer matches, the current answer stays as it is.
                        For Each oAnswer As Answer In TargetDimension.Answers
                            If oAnswer.BackendName = Me.Shape.ToString() Then
                                TargetDimension.SetCurrentAnswerAndAnsweredBy(oAnswer, AnsweredBy.ObjectCoded)
                                Exit For
                            End If
                        Next
                End Select

            ' Delegates the choice of answer to SyncToAssignedCallSize. Unlike the numeric cases,
            ' the log entry is written after the sync, and it uses the Width value captured before
            ' the call as the old value.
            Case "CalloutWidth"
                Dim iDim As Double = Width
                Me.SyncToAssignedCallSize(Me.Width, TargetDimension)
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, iDim.ToString, Width.ToString, "SyncToAssignedDimension"))
                End If
            ' Works like CalloutWidth, using Height.
            Case "CalloutHeight"
                Dim iDim As Double = Height
                Me.SyncToAssignedCallSize(Me.Height, TargetDimension)
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, iDim.ToString, Height.ToString, "SyncToAssignedDimension"))
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Selects a dimension answer for a callout size, with a tolerance of 0.001. If the current
    ''' answer is negative, for example the -99 custom answer, it is kept. If the current answer
    ''' already equals propertyValue, nothing changes. Otherwise every answer is scanned, and a
    ''' later match overwrites an earlier one. Example with answers 0, 24, 36 and -99: a
    ''' propertyValue of 36.0004 selects 36, a value of 30 falls back to -99, and a value of 0 or
    ''' below selects 0.
    ''' </summary>
    Protected Shared Sub SyncToAssignedCallSize(ByVal propertyValue As Double, ByVal targetDimension As ParadigmPlus.Dimension)
        If targetDimension.CurrentAnswer IsNot Nothing Then
            ' Once a custom (negative) answer is current, later pushes never replace it, so a
            ' user's custom choice survives.
            If targetDimension.CurrentAnswer.FloatValue < -0.001 Then Return
            If Math.Abs(targetDimension.CurrentAnswer.FloatValue - propertyValue) < 0.001 Then Return   'Nothing to do
        End If

        Dim ansAdp As Answer = Nothing
        Dim ansCallSizeZero As Answer = Nothing
        For Each oCurrentAnswer As Answer In targetDimension.Answers
            ' The -99 answer is tested first, so it is only ever taken as the fallback and never
            ' as a size match.
            If Math.Abs(oCurrentAnswer.FloatValue - (-99)) < 0.001 Then 'Custom
                ansCallSizeZero = oCurrentAnswer
            ElseIf oCurrentAnswer.Visible AndAlso Math.Abs(oCurrentAnswer.FloatValue - 0) < 0.001 AndAlso propertyValue < 0.001 Then
                ansAdp = oCurrentAnswer
            ElseIf oCurrentAnswer.Visible AndAlso GeneralMath.EqualWithinTolerance(oCurrentAnswer.FloatValue, propertyValue, 0.001) Then
                ansAdp = oCurrentAnswer
            End If
        Next
        ' If no visible answer matched, the -99 answer is used. When the dimension has no -99
        ' answer either, ansAdp is Nothing when it is passed on.
        If ansAdp Is Nothing Then ansAdp = ansCallSizeZero
        targetDimension.SetCurrentAnswerAndAnsweredBy(ansAdp, AnsweredBy.ObjectCoded)
    End Sub

    ''' <summary>
    ''' When OnSyncingToAssignedDimension returns True, the default push is cancelled, so a handler
    ''' can take over or suppress the sync for this property.
    ''' </summary>
    Protected Sub SyncToAssignedDimensionWithEvent(ByVal PropertyName As String, ByVal TargetDimension As ParadigmPlus.Dimension)
        If OnSyncingToAssignedDimension(PropertyName, TargetDimension) Then Exit Sub
        SyncToAssignedDimension(PropertyName, TargetDimension)
    End Sub

    ''' <summary>
    ''' Empty in the base class, so questions receive nothing unless a subclass overrides this.
    ''' </summary>
    Protected Overridable Sub SyncToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As ParadigmPlus.Question)

    End Sub

    ''' <summary>
    ''' Uses the same cancel pattern as the dimension wrapper, through OnSyncingToAssignedQuestion.
    ''' </summary>
    Protected Sub SyncToAssignedQuestionWithEvent(ByVal PropertyName As String, ByVal TargetQuestion As ParadigmPlus.Question)
        If OnSyncingToAssignedQuestion(PropertyName, TargetQuestion) Then Exit Sub
        SyncToAssignedQuestion(PropertyName, TargetQuestion)
    End Sub

    ''' <summary>
    ''' The base class syncs no other assigned items. Subclasses override this to handle their own.
    ''' </summary>
    Protected Overridable Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)

    End Sub

    ''' <summary>
    ''' Uses the same cancel pattern, through OnSyncingToAssignedOther.
    ''' </summary>
    Protected Sub SyncToAssignedOtherWithEvent(ByVal PropertyName As String, ByVal TargetOther As Object)
        If OnSyncingToAssignedOther(PropertyName, TargetOther) Then Exit Sub
        SyncToAssignedOther(PropertyName, TargetOther)
    End Sub


    ''' <summary>
    ''' Syncs From the assigned dimemsions the appropriate values
    ''' </summary>
    Public Function SyncFromAssigned() As Boolean

        ' Becomes True as soon as any single item is synced. It reports that a pull was attempted,
        ' not that a value actually changed.
        Dim bResult As Boolean = False

        ' Dimensions are pulled only when SyncSettings.SyncDimensions is on, and only for entries
        ' whose required-check passes.
        If Me.SyncSettings.SyncDimensions = True Then
            'iterate through and sync from the associated PKs
            'so standard ADPs using the sync management 
            For Each iKVP As KeyValuePair(Of String, Dimension) In Me.PropertyToDimension
                If Me.IsSyncRequiredForDimensionWithEvent(iKVP.Key, iKVP.Value) = True Then
                    Me.SyncFromAssignedDimensionWithEvent(iKVP.Key, iKVP.Value)
                    bResult = True
                End If
            Next

        End If


        ' Questions are pulled only when SyncSettings.SyncQuestions is on.
        If Me.SyncSettings.SyncQuestions = True Then
            For Each iKvp As KeyValuePair(Of String, Question) In Me.PropertyToQuestion
                If Me.IsSyncRequiredForQuestionWithEvent(iKvp.Key, iKvp.Value) = True Then
                    Me.SyncFromAssignedQuestionWithEvent(iKvp.Key, iKvp.Value)
                    bResult = True
                End If
            Next
        End If

        ' Other items are not gated by any SyncSettings flag; each is checked only through
        ' IsSyncRequiredForOtherWithEvent.
        For Each oOtherKVP As KeyValuePair(Of String, Object) In Me.PropertyToOther
            If Me.IsSyncRequiredForOtherWithEvent(oOtherKVP.Key, oOtherKVP.Value) = True Then
                Me.SyncFromAssignedOtherWithEvent(oOtherKVP.Key, oOtherKVP.Value)
                bResult = True
            End If

        Next

        ' The drawing sync runs only when SyncDrawing is on, oPropertyToDrawing has entries, and
        ' GetParametricParameters returns a non-empty list. That list is fetched once and shared
        ' by every property name.
        If Me.SyncSettings.SyncDrawing = True Then
            If Me.oPropertyToDrawing IsNot Nothing AndAlso Me.oPropertyToDrawing.Count <> 0 Then
                Dim paramList As ParametricParameterList = Me.GetParametricParameters

                If paramList IsNot Nothing AndAlso paramList.Count > 0 Then
                    For Each PropertyName As String In Me.oPropertyToDrawing
                        If Me.IsSyncRequiredForDrawingWithEvent(PropertyName, paramList) = True Then
                            Me.SyncFromAssignedDrawingWithEvent(PropertyName, paramList)
                            bResult = True
                        End If
                    Next
                End If

            End If
        End If

        ' Callers can use True to tell that at least one property may have been updated from its
        ' assigned items.
        Return bResult


    End Function

    ''' <summary>
    ''' When OnSyncingFromAssignedDimension returns True, the default pull is skipped.
    ''' </summary>
    Protected Sub SyncFromAssignedDimensionWithEvent(ByVal PropertyName As String, ByVal TargetDimension As ParadigmPlus.Dimension)
        If OnSyncingFromAssignedDimension(PropertyName, TargetDimension) Then Exit Sub
        SyncFromAssignedDimension(PropertyName, TargetDimension)
    End Sub

    ''' <summary>
    ''' The reverse of SyncToAssignedDimension, using the same property names. Numeric cases log the
    ''' property as the old value and the dimension value as the new one, then assign the property.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As ParadigmPlus.Dimension)
        Select Case PropertyName

            Case "Width"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Width.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                ' Width takes the dimension value directly, without the StartX span used when
                ' pushing, so a round trip can carry the Single rounding back into Width.
                Width = TargetDimension.Value

            Case "Height"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Height.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                Height = TargetDimension.Value
            Case "ShortSide"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, ShortSide.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                ShortSide = TargetDimension.Value

            Case "HeadLength"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, HeadLength.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                HeadLength = TargetDimension.Value

            Case "Radius"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Radius.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                Radius = TargetDimension.Value

            Case "MinorRadius"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, MinorRadius.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                MinorRadius = TargetDimension.Value

            Case "MajorRadius"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, MajorRadius.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                MajorRadius = TargetDimension.Value

            Case "XAxis"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, XAxis.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                XAxis = TargetDimension.Value

            Case "YAxis"
                If Me.HistoryEnabled Then
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, YAxis.ToString(), TargetDimension.Value.ToString, "SyncFromAssignedDimension"))
                End If
                YAxis = TargetDimension.Value

            ' A current answer with an unknown backend name leaves Facing unchanged. No current
            ' answer at all sets Facing to NotSupported. This case writes no log entry.
            Case "Facing"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    Select Case TargetDimension.CurrentAnswer.BackendName
                        Case "Left"
                            Me.Facing = FacingTypes.Left
                        Case "Right"
                            Me.Facing = FacingTypes.Right
                        Case "NotSupported"
                            Me.Facing = FacingTypes.NotSupported
                    End Select
                Else
                    Me.Facing = FacingTypes.NotSupported
                End If
            ' Applies the chosen hold answer to the width measurement. The sizing method is
            ' changed only when it differs, and always with the UserSpecified reason. Unknown
            ' answer names, a missing current answer, or missing measurement info change nothing.
            Case "Hold Width"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Width) = True Then
                        Dim oMeasurementInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
                        Select Case TargetDimension.CurrentAnswer.BackendName
                            Case "Yes - Fixed"
                                If oMeasurementInfo.SizingMethod <> MeasurementSizingMethods.Fixed Then
                                    Me.TrySetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)
                                End If

                            Case "No"
                                If oMeasurementInfo.SizingMethod <> MeasurementSizingMethods.Standard Then
                                    Me.TrySetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Standard, MeasurementSizingMethodReasons.UserSpecified)
                                End If

                            Case "Yes - Proportional"
                                If oMeasurementInfo.SizingMethod <> MeasurementSizingMethods.Proportional Then
                                    Me.TrySetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Proportional, MeasurementSizingMethodReasons.UserSpecified)
                                End If

                        End Select
                    End If
                End If
            ' The height counterpart of "Hold Width".
            Case "Hold Height"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    If Me.IsMeasurementInfoAvailable(ExtendedMeasurementTypes.Height) = True Then
                        Dim oMeasurementInfo As IMeasurementInfo = Me.GetMeasurementInfo(ExtendedMeasurementTypes.Height)
                        Select Case TargetDimension.CurrentAnswer.BackendName
                            Case "Yes - Fixed"
                                If oMeasurementInfo.SizingMethod <> MeasurementSizingMethods.Fixed Then
                                    Me.TrySetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)
                                End If

                            Case "No"
                                If oMeasurementInfo.SizingMethod <> MeasurementSizingMethods.Standard Then
                                    Me.TrySetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Standard, MeasurementSizingMethodReasons.UserSpecified)
                                End If

                            Case "Yes - Proportional"
                                If oMeasurementInfo.SizingMethod <> MeasurementSizingMethods.Proportional Then
                                    Me.TrySetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Proportional, MeasurementSizingMethodReasons.UserSpecified)
                                End If

                        End Select
                    End If
                End If
            ' For a WindowGroup, the current answer's backend name is parsed as an ExtendedShapes
            ' value. A name that does not parse is swallowed and leaves Shape unchanged.
            Case "Shape"
                Select Case Me.AssignedType
                    Case ADPAssignedItemTypes.WindowGroup
                        If TargetDimension.CurrentAnswer IsNot Nothing Then
                            Try
                                Shape = [Enum].Parse(GetType(ExtendedShapes), TargetDimension.CurrentAnswer.BackendName)
                            Catch ex As Exception
                                '--- Do nothing for now
                            End Try
                        End If
                End Select
            ' Only a positive answer value is applied. Both the 0 answer and the -99 custom answer
            ' leave Width as it is, so a custom width set elsewhere is not overwritten. For
            ' example, an answer of 24 sets Width to 24.
            Case "CalloutWidth"
                If TargetDimension.CurrentAnswer IsNot Nothing AndAlso TargetDimension.CurrentAnswer.FloatValue > 0 Then
                    If Me.HistoryEnabled Then
                        Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Width.ToString(), TargetDimension.CurrentAnswer.FloatValue.ToString, "SyncFromAssignedDimension"))
                    End If
                    Width = TargetDimension.CurrentAnswer.FloatValue
                End If

            ' Works like CalloutWidth; only a positive answer value updates Height.
            Case "CalloutHeight"
                If TargetDimension.CurrentAnswer IsNot Nothing AndAlso TargetDimension.CurrentAnswer.FloatValue > 0 Then
                    If Me.HistoryEnabled Then
                        Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Height.ToString(), TargetDimension.CurrentAnswer.FloatValue.ToString, "SyncFromAssignedDimension"))
                    End If
                    Height = TargetDimension.CurrentAnswer.FloatValue
                End If
        End Select
    End Sub

    ''' <summary>
    ''' When OnSyncingFromAssignedQuestion returns True, the pull for this question is skipped.
    ''' </summary>
    Protected Sub SyncFromAssignedQuestionWithEvent(ByVal PropertyName As String, ByVal TargetQuestion As ParadigmPlus.Question)
        If OnSyncingFromAssignedQuestion(PropertyName, TargetQuestion) Then Exit Sub
        SyncFromAssignedQuestion(PropertyName, TargetQuestion)
    End Sub

    ''' <summary>
    ''' Empty in the base class, so question values are pulled only by a subclass override.
    ''' </summary>
    Protected Overridable Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As ParadigmPlus.Question)

    End Sub

    ''' <summary>
    ''' When OnSyncingFromAssignedOther returns True, the pull is skipped. Otherwise it calls
    ''' SyncFromAssignedOther.
    ''' </summary>
    Protected Sub SyncFromAssignedOtherWithEvent(ByVal PropertyName As String, ByVal TargetOther As Object)
        If OnSyncingFromAssignedOther(PropertyName, TargetOther) Then Exit Sub
        SyncFromAssignedOther(PropertyName, TargetOther)
    End Sub


#End Region

End Class
