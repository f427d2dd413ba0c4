Imports System.Drawing.Design
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.ZALDETIAMath
Imports ZALDETIA.Basics
Imports ZALDETIA.BasicsBTS
Imports ZALDETIA.BasicsBTS.Utility
Imports ZALDETIA.BasicsFloat
Imports ZALDETIA.BasicsInteger

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

    '***********************************************************************************
    ' Name:    Get TCD Modified Windowset Dimensions
    ' Purpose: Reruns the TCD when a dimension value has been changed.
    ' Object:  All/None
    ' Inputs:  WeltaRia.AWindowset containing the modified Dimension.
    '          WeltaRia.DimensionList to save modified Dimensions.
    ' Outputs: None
    ' Result:  TCD is re-run.  Modified Dimensions populated in the provided DimensionList.
    ' Date 2/25/2018
    '***********************************************************************************
    Public Function GetTCDModifiedWindowsetDimensions(ByVal SourceWindowset As WeltaRia.AWindowset, ByVal NewDimension As WeltaRia.Dimension,
                                                      ByVal OldDimension As WeltaRia.Dimension, ByVal SourceModifiedDimensions As WeltaRia.DimensionList,
                                                      ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim Success As Boolean = False
        'We check if changing this dimension affects the unit via a TCD.
        If IsTCDShape(SourceWindowset) AndAlso IsTCDDimension(NewDimension) Then
            ' An old value of zero or less means there is no current shape to preserve.
            ' NewDimension then keeps the entered value, is not added to SourceModifiedDimensions,
            ' and the call reports success.
            If OldDimension.Value > 0 Then
                ' The requested value is kept aside and the dimension is put back to its old value
                ' before the generator is built. RunStandardTCD receives the requested value
                ' separately, as InputDimensionValue, while the unit's dimensions still describe
                ' the current shape.
                Dim InputDimensionValue = NewDimension.Value
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                'Run the standard check that tries to preserve the current shape.
                Dim UpdatedTemplate As IDimensioningTemplate
                Dim TemplateGen As IDimensioningTemplateGenerator = New DimensioningTemplateGenerator
                TemplateGen.AssignedWindowset = SourceWindowset
                TemplateGen.Shape = GetTCDWindowsetShape(SourceWindowset)
                For Each ThisDimension As WeltaRia.Dimension In SourceWindowset.Dimensions
                    TemplateGen.AssignedDimensions.Add(ThisDimension)
                Next
                UpdatedTemplate = New DimensioningTemplate
                If RunStandardTCD(TemplateGen, NewDimension.MeasurementKind, InputDimensionValue, UpdatedTemplate, SourceRecalculateErrors) Then
                    If GetTCDModifiedDimensions(UpdatedTemplate, SourceWindowset.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors) Then Success = True
                Else
                    ' This is the fallback when the shape-preserving run fails. The requested
                    ' value is written straight onto the dimension, the template is regenerated
                    ' from the dimensions as they now stand, and the result is accepted only if it
                    ' still matches the starting shape.
                    NewDimension.SetValueAndAnsweredBy(InputDimensionValue, WeltaRia.AnsweredBy.Library)
                    If TemplateGen.UpdateDimensioningTemplate(UpdatedTemplate) Then
                        Dim ShapeDefGenerator = New ShapeDefinitionFactory
                        Dim ShapeDefComparer = New ShapeDefinitionComparer
                        Dim MatchingShapes() As ExtendedShapes = ShapeDefComparer.GetMatchingShapes(ShapeDefGenerator.GenerateDefinitionFromTCD(UpdatedTemplate), ShapeDefGenerator.GenerateStandardShapeDefinitions())
                        If MatchingShapes.Length > 0 Then
                            'Is the shape we got back the same shape that we started with?
                            If TemplateGen.Shape = MatchingShapes(0) Then
                                Success = True
                            End If
                        Else
                            'no shape definition match found
                            Dim CurrentError As New DimensioningTemplateRecalculateError
                            CurrentError.Message = "The shape of the resized unit was unknown.  This is most likely due to invalid dimensions being entered for the current shape."
                            SourceRecalculateErrors.Add(CurrentError)
                        End If
                        If Success = True Then
                            ' NewDimension already holds the requested value at this point.
                            ' GetTCDModifiedDimensions adds a dimension only when the template
                            ' value differs from it by more than 0.001, so the edited dimension is
                            ' added here explicitly, ahead of the derived ones.
                            SourceModifiedDimensions.Add(NewDimension)
                            Success = GetTCDModifiedDimensions(UpdatedTemplate, SourceWindowset.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors)

                        End If
                    End If
                    'This code is to make sure that if we fail we reset the dimension value.
                    If Not Success Then
                        ' On any failure the dimension returns to its old value. Any errors
                        ' already added to SourceRecalculateErrors stay in the list for the
                        ' caller.
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                    End If
                End If
            Else
                'Original Dimension has <= 0 Value.
                Success = True
            End If
        Else
            ' Dimensions outside the TCD, or units whose shape the TCD does not know, are taken as
            ' entered, with no recalculation.
            SourceModifiedDimensions.Add(NewDimension)
            Success = True
        End If

        Return Success
    End Function

    '***********************************************************************************
    ' Name:    Get TCD Modified Window Dimensions
    ' Purpose: Reruns the TCD when a dimension value has been changed.
    ' Object:  All/None
    ' Inputs:  WeltaRia.AWindow containing the modified Dimension.
    '          WeltaRia.DimensionList to save modified Dimensions.
    ' Outputs: None
    ' Result:  TCD is re-run.  Modified Dimensions populated in the provided DimensionList.
    ' Date 2/25/2012
    '***********************************************************************************
    Public Function GetTCDModifiedWindowDimensions(ByVal SourceWindow As WeltaRia.AWindow, ByVal NewDimension As WeltaRia.Dimension,
                                                   ByVal OldDimension As WeltaRia.Dimension, ByVal SourceModifiedDimensions As WeltaRia.DimensionList,
                                                   ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim Success As Boolean = False
        'We check if changing this dimension affects the unit via a TCD.
        If IsTCDShape(SourceWindow) AndAlso IsTCDDimension(NewDimension) Then
            ' A new value of 0.001 or less is refused: the dimension reverts to the old value and
            ' False is returned without adding any error.
            If NewDimension.Value > 0.001 Then
                ' The 0.001 threshold means a tiny positive old value such as 0.0005 counts as
                ' unset and takes the no-recalculation branch.
                If OldDimension.Value > 0.001 Then

                    Dim InputDimensionValue = NewDimension.Value
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                    'Run the standard check that tries to preserve the current shape.
                    Dim UpdatedTemplate As IDimensioningTemplate
                    Dim TemplateGen As IDimensioningTemplateGenerator = New DimensioningTemplateGenerator
                    TemplateGen.AssignedWindow = SourceWindow
                    TemplateGen.Shape = GetTCDWindowShape(SourceWindow)
                    For Each ThisDimension As WeltaRia.Dimension In SourceWindow.Dimensions
                        TemplateGen.AssignedDimensions.Add(ThisDimension)
                    Next
                    UpdatedTemplate = New DimensioningTemplate
                    If RunStandardTCD(TemplateGen, NewDimension.MeasurementKind, InputDimensionValue, UpdatedTemplate, SourceRecalculateErrors) Then
                        If GetTCDModifiedDimensions(UpdatedTemplate, SourceWindow.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors) Then Success = True

                    Else
                        NewDimension.SetValueAndAnsweredBy(InputDimensionValue, WeltaRia.AnsweredBy.Library)
                        If TemplateGen.UpdateDimensioningTemplate(UpdatedTemplate) Then
                            Dim ShapeDefGenerator = New ShapeDefinitionFactory
                            Dim ShapeDefComparer = New ShapeDefinitionComparer
                            Dim MatchingShapes() As ExtendedShapes = ShapeDefComparer.GetMatchingShapes(ShapeDefGenerator.GenerateDefinitionFromTCD(UpdatedTemplate), ShapeDefGenerator.GenerateStandardShapeDefinitions())
                            If MatchingShapes.Length > 0 Then
                                'Is the shape we got back the same shape that we started with?
                                If TemplateGen.Shape = MatchingShapes(0) Then
                                    Success = True
                                End If
                            Else
                                'no shape definition match found
                                Dim CurrentError As New DimensioningTemplateRecalculateError
                                CurrentError.Message = "The shape of the resized unit was unknown.  This is most likely due to invalid dimensions being entered for the current shape."
                                SourceRecalculateErrors.Add(CurrentError)
                            End If
                            If Success = True Then
                                SourceModifiedDimensions.Add(NewDimension)
                                Success = GetTCDModifiedDimensions(UpdatedTemplate, SourceWindow.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors)
                            End If
                        End If
                        'This code is to make sure that if we fail we reset the dimension value.
                        If Not Success Then
                            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                        End If
                    End If
                Else
                    'Original Dimension has <= 0 Value.
                    Success = True
                End If
            Else
                ' The refused value is replaced by the old one before returning, so the unit never
                ' keeps a zero or near-zero dimension.
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
            End If

        Else
            SourceModifiedDimensions.Add(NewDimension)
            Success = True
        End If

        Return Success
    End Function


    '***********************************************************************************
    ' Name:    Get TCD Modified ADP Dimensions
    ' Purpose: Reruns the TCD when a dimension value has been changed.
    ' Object:  Any Dimensioned object with an ADP (Windowset, Window, ADP itself).
    ' Inputs:  WeltaRia.AdvancedDrawingParametric containing the modified Dimension.
    '          WeltaRia.DimensionList to save modified Dimensions.
    ' Outputs: None
    ' Result:  TCD is re-run.  Modified Dimensions populated in the provided DimensionList.
    ' Date 10/18/2011
    '***********************************************************************************
    Public Function GetTCDModifiedADPDimensions(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal NewDimension As WeltaRia.Dimension,
                                                ByVal OldDimension As WeltaRia.Dimension, ByVal SourceModifiedDimensions As WeltaRia.DimensionList,
                                                ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim Success As Boolean = False
        'We check if changing this dimension affects the unit via a TCD.
        If IsTCDShape(SourceADP) AndAlso IsTCDDimension(NewDimension) Then
            If OldDimension.Value > 0 Then
                Dim InputDimensionValue = NewDimension.Value
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                'Run the standard check that tries to preserve the current shape.
                Dim UpdatedTemplate As IDimensioningTemplate
                Dim TemplateGen As IDimensioningTemplateGenerator = New DimensioningTemplateGenerator
                TemplateGen.AssignedADP = SourceADP
                TemplateGen.Shape = GetTCDADPShape(SourceADP)
                ' These dimensions come from the ADP's PropertyToDimension map and are used only
                ' as the write-back target. They are not added to the generator's
                ' AssignedDimensions.
                Dim AllADPDimensions As New DimensionList
                For Each Key In SourceADP.PropertyToDimension.Keys
                    AllADPDimensions.Add(SourceADP.PropertyToDimension(Key))
                Next
                UpdatedTemplate = New DimensioningTemplate
                If RunStandardTCD(TemplateGen, NewDimension.MeasurementKind, InputDimensionValue, UpdatedTemplate, SourceRecalculateErrors) Then
                    If GetTCDModifiedDimensions(UpdatedTemplate, AllADPDimensions, SourceModifiedDimensions, SourceRecalculateErrors) Then Success = True
                Else
                    NewDimension.SetValueAndAnsweredBy(InputDimensionValue, WeltaRia.AnsweredBy.Library)
                    If TemplateGen.UpdateDimensioningTemplate(UpdatedTemplate) Then
                        ' Unlike the windowset and window versions, this fallback accepts the
                        ' regenerated template without comparing its shape against the starting
                        ' shape.
                        If GetTCDModifiedDimensions(UpdatedTemplate, AllADPDimensions, SourceModifiedDimensions, SourceRecalculateErrors) Then Success = True
                    End If
                    'This code is to make sure that if we fail we reset the dimension value.
                    If Not Success Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                    End If
                End If
            Else
                'Original Dimension has <= 0 Value.
                Success = True
            End If
        Else
            SourceModifiedDimensions.Add(NewDimension)
            Success = True
        End If

        Return Success

    End Function

    ''' <summary>
    ''' Tip-to-tip edits on a window group are recalculated against the group's wrapper ADP. If the
    ''' group ADP is not synced at Shape level, or there is no wrapper ADP, False is returned and
    ''' nothing is changed.
    ''' </summary>
    Protected Function GetTCDModifiedWindowGroupTipToTipDimensions(ByVal SourceWindowGroup As AWindowGroup, ByVal NewDimension As Dimension,
                                                                   ByVal OldDimension As Dimension, ByVal SourceModifiedDimensions As DimensionList,
                                                                   ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim Success As Boolean = False

        If IsWindowGroupADPSynced(SourceWindowGroup, ADPSyncLevels.Shape) Then
            Dim WGADP = SourceWindowGroup.ADP
            Dim WrapperADP = WindowGroupADPGroupManager.GetTargetADP(WGADP)
            If Not WrapperADP Is Nothing Then
                If IsTCDShape(WrapperADP) AndAlso IsTCDMeasurementType(QnAHelpers.GetTipToTipDimensionMeasurementType(NewDimension)) Then
                    If OldDimension.Value > 0 Then
                        Dim InputDimensionValue = NewDimension.Value
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                        'Run the standard check that tries to preserve the current shape.
                        Dim UpdatedTemplate As IDimensioningTemplate
                        Dim TemplateGen As IDimensioningTemplateGenerator = New DimensioningTemplateGenerator
                        TemplateGen.AssignedADP = WrapperADP
                        TemplateGen.Shape = WrapperADP.Shape
                        'add every dimension in the WG as T2T, in case we need to look for a step
                        For Each WGDim As Dimension In SourceWindowGroup.Dimensions
                            If QnAHelpers.IsTipToTipDimension(WGDim) Then
                                ' The group dimensions are cloned so that switching
                                ' MeasurementKind to the tip-to-tip type does not alter the
                                ' group's own dimensions.
                                Dim NewWGDim = WGDim.Clone
                                NewWGDim.MeasurementKind = QnAHelpers.GetTipToTipDimensionMeasurementType(WGDim)
                                TemplateGen.AssignedDimensions.Add(NewWGDim)
                            End If
                        Next

                        UpdatedTemplate = New DimensioningTemplate
                        ' The measurement type passed in is the tip-to-tip type of the edited
                        ' dimension, matching the kinds given to the cloned dimensions above.
                        If RunStandardTCD(TemplateGen, QnAHelpers.GetTipToTipDimensionMeasurementType(NewDimension), InputDimensionValue, UpdatedTemplate, SourceRecalculateErrors) Then
                            ' Results are written back by tip-to-tip type rather than by name,
                            ' because the template was built from clones carrying tip-to-tip
                            ' kinds.
                            If GetTCDModifiedTipToTipDimensions(UpdatedTemplate, SourceWindowGroup.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors) Then Success = True
                        Else
                            ' This path has no fallback that applies the entered value directly; a
                            ' failed standard run always restores the old value.
                            Success = False
                            'This code is to make sure that if we fail we reset the dimension value.
                            If Success = False Then
                                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                            End If
                        End If

                    Else
                        'Original Dimension has <= 0 Value.
                        Success = True
                    End If
                Else
                    SourceModifiedDimensions.Add(NewDimension)
                    Success = True
                End If
            End If
        End If

        Return Success
    End Function

    ''' <summary>
    ''' Both steps always run because plain And does not short-circuit: the ADP step still updates
    ''' dimensions even when the tip-to-tip step returns False. The combined result is True only if
    ''' both return True.
    ''' </summary>
    Public Function GetStandaloneTCDModifiedWindowGroupDimensions(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceModifiedDimensions As DimensionList,
                                                                  ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim Success As Boolean = True
        Success = Success And GetStandaloneTCDModifiedWindowGroupTipToTipDimensions(SourceWindowGroup, SourceModifiedDimensions, SourceRecalculateErrors)
        Dim TemplateGen As IDimensioningTemplateGenerator
        TemplateGen = New DimensioningTemplateGenerator
        TemplateGen.AssignedWindowGroup = SourceWindowGroup
        TemplateGen.Shape = GetTCDWindowGroupShape(SourceWindowGroup)
        Success = Success And GetStandaloneTCDModifiedADPDimensions(TemplateGen, SourceWindowGroup.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors)
        Return Success
    End Function

    ''' <summary>
    ''' Reruns the windowset's template without a value change; the shape comes from the windowset
    ''' ADP when synced.
    ''' </summary>
    Public Function GetStandaloneTCDModifiedWindowsetDimensions(ByVal SourceWindowset As AWindowset, ByVal SourceModifiedDimensions As DimensionList,
                                                                ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim TemplateGen As IDimensioningTemplateGenerator
        TemplateGen = New DimensioningTemplateGenerator
        TemplateGen.AssignedWindowset = SourceWindowset
        TemplateGen.Shape = GetTCDWindowsetShape(SourceWindowset)
        Return GetStandaloneTCDModifiedADPDimensions(TemplateGen, SourceWindowset.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors)
    End Function

    ''' <summary>
    ''' Reruns the window's template without a value change; the shape comes from the window ADP
    ''' when synced.
    ''' </summary>
    Public Function GetStandaloneTCDModifiedWindowDimensions(ByVal SourceWindow As AWindow, ByVal SourceModifiedDimensions As DimensionList,
                                                             ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim TemplateGen As IDimensioningTemplateGenerator
        TemplateGen = New DimensioningTemplateGenerator
        TemplateGen.AssignedWindow = SourceWindow
        TemplateGen.Shape = GetTCDWindowShape(SourceWindow)
        Return GetStandaloneTCDModifiedADPDimensions(TemplateGen, SourceWindow.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors)
    End Function

    '***********************************************************************************
    ' Name:    Get Standalone TCD Modified ADP Dimensions
    ' Purpose: Reruns the TCD when a dimension value has been changed.
    ' Object:  Any Dimensioned object with an ADP (Windowset, Window, ADP itself).
    ' Inputs:  WeltaRia.AdvancedDrawingParametric containing the modified Dimension.
    '          WeltaRia.DimensionList to save modified Dimensions.
    ' Outputs: None
    ' Result:  TCD is re-run.  Modified Dimensions populated in the provided DimensionList.
    ' Date 10/18/2011
    '***********************************************************************************
    Public Function GetStandaloneTCDModifiedADPDimensions(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal SourceModifiedDimensions As DimensionList,
                                      ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim TemplateGen As IDimensioningTemplateGenerator

        TemplateGen = New DimensioningTemplateGenerator
        TemplateGen.AssignedADP = SourceADP
        TemplateGen.Shape = GetTCDADPShape(SourceADP)
        Dim AllADPDimensions As New DimensionList
        For Each Key In SourceADP.PropertyToDimension.Keys
            AllADPDimensions.Add(SourceADP.PropertyToDimension(Key))
        Next
        Return GetStandaloneTCDModifiedADPDimensions(TemplateGen, AllADPDimensions, SourceModifiedDimensions, SourceRecalculateErrors)
    End Function

    Public Function GetStandaloneTCDModifiedWindowGroupTipToTipDimensions(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceModifiedDimensions As DimensionList,
                                                                          ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim Success As Boolean = False

        ' In the sun room configurator this returns False before touching anything. Through the
        ' And in GetStandaloneTCDModifiedWindowGroupDimensions, that makes the group result False
        ' even when the ADP step succeeds.
        If LibraryObject.InSunRoomConfigurator Then
            Return False
        End If

        If IsWindowGroupADPSynced(SourceWindowGroup, ADPSyncLevels.Shape) Then
            Dim WGADP As AAdvacnedDrawingParametric = SourceWindowGroup.ADP
            ' DirectCast requires the group ADP to be a WindowGroupADPGroupManager, otherwise it
            ' throws InvalidCastException. The key is checked first so the lookup on the next line
            ' never runs for a missing key.
            If DirectCast(WGADP, WindowGroupADPGroupManager).WrapperADPs.ContainsKey(DirectCast(WGADP, WindowGroupADPGroupManager).TargetWrapperADPKey) Then
                Dim WrapperADP As AAdvacnedDrawingParametric = DirectCast(WGADP, WindowGroupADPGroupManager).WrapperADPs(DirectCast(WGADP, WindowGroupADPGroupManager).TargetWrapperADPKey)
                If Not WrapperADP Is Nothing Then
                    Dim UpdatedTemplate As IDimensioningTemplate
                    Dim TemplateGen As IDimensioningTemplateGenerator = New DimensioningTemplateGenerator
                    TemplateGen.AssignedADP = WrapperADP
                    ' No value changes here; the wrapper ADP's template is regenerated as it
                    ' stands, and tip-to-tip dimensions are written back only if the shape it
                    ' describes matches the current shape.
                    TemplateGen.Shape = GetTCDADPShape(WrapperADP)
                    UpdatedTemplate = New DimensioningTemplate
                    If TemplateGen.UpdateDimensioningTemplate(UpdatedTemplate) Then
                        Dim ShapeDefGenerator = New ShapeDefinitionFactory
                        Dim ShapeDefComparer = New ShapeDefinitionComparer
                        Dim MatchingShapes() As ExtendedShapes = ShapeDefComparer.GetMatchingShapes(ShapeDefGenerator.GenerateDefinitionFromTCD(UpdatedTemplate), ShapeDefGenerator.GenerateStandardShapeDefinitions())
                        If MatchingShapes.Length > 0 Then
                            'Is the shape we got back the same shape that we started with?
                            If TemplateGen.Shape = MatchingShapes(0) Then
                                Success = True
                            End If
                        Else
                            'no shape definition match found
                            Dim CurrentError As New DimensioningTemplateRecalculateError
                            CurrentError.Message = "The shape of the resized unit was unknown.  This is most likely due to invalid dimensions being entered for the current shape."
                            SourceRecalculateErrors.Add(CurrentError)
                        End If
                        If Success = True Then
                            Success = GetTCDModifiedTipToTipDimensions(UpdatedTemplate, SourceWindowGroup.Dimensions, SourceModifiedDimensions, SourceRecalculateErrors)
                        End If
                    End If
                    Return GetStandaloneTCDModifiedADPDimensions(WrapperADP, SourceModifiedDimensions, SourceRecalculateErrors)
                End If
            End If
        End If

        Return Success
    End Function


    '***********************************************************************************
    ' Name:    Get Standalone TCD Modified ADP Dimensions
    ' Purpose: Reruns the TCD WITHOUT a dimension value being changed.
    ' Object:  Any Dimensioned object with an ADP (Windowset, Window, ADP itself).
    ' Inputs:  IDimensioningTemplateGenerator set up for the object.
    '          WeltaRia.DimensionList containing the collection of Dimensions to compare between.
    '          WeltaRia.DimensionList to save modified Dimensions.
    ' Outputs: None
    ' Result:  TCD is re-run.  Modified Dimensions populated in the provided DimensionList.
    ' Date 9/13/2011
    '***********************************************************************************
    Public Function GetStandaloneTCDModifiedADPDimensions(ByVal SourceTemplateGenerator As IDimensioningTemplateGenerator, ByVal SourceDimensions As DimensionList,
                                                          ByVal SourceModifiedDimensions As DimensionList, ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        ' Reruns the template with no edited value. An empty match list adds an error, while a
        ' shape mismatch returns False with no error. Dimensions are written back only when the
        ' shape is unchanged.
        Dim Success As Boolean = False
        Dim UpdatedTemplate As IDimensioningTemplate

        UpdatedTemplate = New DimensioningTemplate
        If SourceTemplateGenerator.UpdateDimensioningTemplate(UpdatedTemplate) Then
            Dim ShapeDefGenerator = New ShapeDefinitionFactory
            Dim ShapeDefComparer = New ShapeDefinitionComparer
            Dim MatchingShapes() As ExtendedShapes = ShapeDefComparer.GetMatchingShapes(ShapeDefGenerator.GenerateDefinitionFromTCD(UpdatedTemplate), ShapeDefGenerator.GenerateStandardShapeDefinitions())
            If MatchingShapes.Length > 0 Then
                'Is the shape we got back the same shape that we started with?
                If SourceTemplateGenerator.Shape = MatchingShapes(0) Then
                    Success = True
                End If
            Else
                'no shape definition match found
                Dim CurrentError As New DimensioningTemplateRecalculateError
                CurrentError.Message = "The shape of the resized unit was unknown.  This is most likely due to invalid dimensions being entered for the current shape."
                SourceRecalculateErrors.Add(CurrentError)
            End If
            If Success = True Then Success = GetTCDModifiedDimensions(UpdatedTemplate, SourceDimensions, SourceModifiedDimensions, SourceRecalculateErrors)

        End If


        Return Success

    End Function

    '***********************************************************************************
    ' Name:    Get TCD Modified Dimensions
    ' Purpose: Gets a collection of modified Dimensions from a TCD Template.
    ' Object:  All/None
    ' Inputs:  WeltaRia.IDimensioningTemplate containing a TCD template.
    '          WeltaRia.DimensionList to get Modified Dimension.
    '          WeltaRia.DimensionList to save modified Dimensions.
    ' Outputs: None
    ' Result:  Modified Dimensions populated in the provided DimensionList.
    ' Date 2/25/2011
    '***********************************************************************************
    Private Function GetTCDModifiedDimensions(ByVal SourceTemplate As IDimensioningTemplate, ByVal SourceDimensions As DimensionList,
                                              ByVal SourceModifiedDimensions As DimensionList, ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim CurrentDimension As WeltaRia.Dimension

        For Each CurrentMeasurement In SourceTemplate.TemplateMeasurements
            ' A template measurement is matched by name first. If no name matches, it takes the
            ' first dimension of the same measurement type, except ISO measurements, which are
            ' only ever matched by name.
            CurrentDimension = SourceDimensions(CurrentMeasurement.Name)
            'If there is no dimension with the same name, get the first dimension of the matching type.
            If CurrentDimension Is Nothing AndAlso CurrentMeasurement.MeasurementType <> MeasurementTypes.ISO Then
                ' If two measurements share a type and neither matches by name, both resolve to
                ' the same first dimension. The later write wins, and that dimension can appear
                ' twice in SourceModifiedDimensions.
                CurrentDimension = SourceDimensions.FindByType(CurrentMeasurement.MeasurementType)
            End If
            'Set if need be.
            If Not CurrentDimension Is Nothing Then
                ' Differences of 0.001 or less are ignored. For example, 36.0 against 36.0005 is
                ' left alone, while 36.0 against 36.002 is overwritten and recorded as modified.
                If Math.Abs(CurrentDimension.Value - CurrentMeasurement.GetValue) > 0.001 Then
                    CurrentDimension.SetValueAndAnsweredBy(CurrentMeasurement.GetValue, WeltaRia.AnsweredBy.Library)
                    SourceModifiedDimensions.Add(CurrentDimension)
                End If
            End If
        Next

        ' This always returns True; a False result from the callers comes from their own checks,
        ' not from the write-back.
        Return True
    End Function

    ''' <summary>
    ''' Writes template results back onto window group dimensions matched only by tip-to-tip type.
    ''' Names are ignored, the first dimension of a matching type wins, and ISO measurements are
    ''' skipped entirely.
    ''' </summary>
    Private Function GetTCDModifiedTipToTipDimensions(ByVal SourceTemplate As IDimensioningTemplate, ByVal SourceDimensions As DimensionList,
                                          ByVal SourceModifiedDimensions As DimensionList, ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
        Dim CurrentDimension As WeltaRia.Dimension

        For Each CurrentMeasurement In SourceTemplate.TemplateMeasurements
            ' Reset on every pass so a dimension matched for one measurement is never reused for
            ' the next.
            CurrentDimension = Nothing
            If CurrentDimension Is Nothing AndAlso CurrentMeasurement.MeasurementType <> MeasurementTypes.ISO Then
                For Each NextDimension As Dimension In SourceDimensions
                    If QnAHelpers.GetTipToTipDimensionMeasurementType(NextDimension) = CurrentMeasurement.MeasurementType Then
                        CurrentDimension = NextDimension
                        Exit For
                    End If
                Next
            End If
            'Set if need be.
            If Not CurrentDimension Is Nothing Then
                If Math.Abs(CurrentDimension.Value - CurrentMeasurement.GetValue) > 0.001 Then
                    CurrentDimension.SetValueAndAnsweredBy(CurrentMeasurement.GetValue, WeltaRia.AnsweredBy.Library)
                    SourceModifiedDimensions.Add(CurrentDimension)
                End If
            End If
        Next

        Return True
    End Function


    '***********************************************************************************
    ' Name:    Get TCD Modified ADP Components
    ' Purpose: Reruns the TCD when a dimension value has been changed.
    ' Object:  ADP and lower.
    ' Inputs:  WeltaRia.AdvancedDrawingParametric containing the modified Dimension.
    '          WeltaRia.DimensionList to save modified Dimensions.
    ' Outputs: None
    ' Result:  TCD is re-run.  Modified Components populated in the provided Components.
    ' Date 8/2010
    '***********************************************************************************
    Public Function GetTCDModifiedADPComponents(ByVal SourceADP As AAdvacnedDrawingParametric,
                                                ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal SourceComponents As List(Of IComponent),
                                                ByVal SourceRecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean

        Dim Success As Boolean = False

        'We check if changing this dimension affects the unit via a TCD.
        If IsTCDShape(SourceADP) Then
            If OldDimension.Value > 0 Then
                Dim InputDimensionValue = NewDimension.Value
                NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                'Run the standard check that tries to preserve the current shape.
                Dim TemplateGen As IDimensioningTemplateGenerator = New DimensioningTemplateGenerator
                TemplateGen.AssignedADP = SourceADP
                TemplateGen.Shape = GetTCDADPShape(SourceADP)
                Dim UpdatedTemplate As IDimensioningTemplate = New DimensioningTemplate
                If RunStandardTCD(TemplateGen, NewDimension.MeasurementKind, InputDimensionValue, UpdatedTemplate, SourceRecalculateErrors) Then
                    ' Components are appended to the caller's list, not replacing what is already
                    ' there, so repeated calls accumulate entries.
                    SourceComponents.AddRange(UpdatedTemplate.Components)
                    Success = True
                Else
                    NewDimension.SetValueAndAnsweredBy(InputDimensionValue, WeltaRia.AnsweredBy.Library)
                    If TemplateGen.UpdateDimensioningTemplate(UpdatedTemplate) Then
                        SourceComponents.AddRange(UpdatedTemplate.Components)
                        Success = True
                    End If
                    'This code is to make sure that if we fail we reset the dimension value.
                    If Not Success Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, WeltaRia.AnsweredBy.Library)
                    End If
                End If

            Else
                'Original Dimension has <= 0 Value.
                Success = True
            End If
        End If

        Return Success

    End Function

    '***********************************************************************************
    ' Name:    GetTCD shape
    ' Purpose: Calls the corresponding get TCD shape with the higher my the highest most priority window object
    '          If you are in IGU and have a grid you will use spacer layout to determine the shape instead
    '          of the window group ADP.
    ' Object:  WG.ADP, Windowset.ADP, Window.ADP, ADP
    ' Inputs:  Appropriate object.
    ' Outputs: ExtendedShape
    ' Result:  Returns the ExtendedShape that best represents the shape that can be found on the Object or its parents
    '          Note: An ExtendedShape is the combination of two old non-extended shape enums.  Example: Rectangle-CO.
    ' Date 2/10
    '***********************************************************************************
    Protected Overridable Function GetTCDWindowGroupShape(ByVal SourceWindowGroup As AWindowGroup) As ExtendedShapes
        ' When the group ADP is not synced at Object level, the function reaches End Function and
        ' returns the default ExtendedShapes value.
        If IsWindowGroupADPSynced(SourceWindowGroup, ADPSyncLevels.Object) Then
            Return DirectCast(SourceWindowGroup.ADP, AAdvacnedDrawingParametric).Shape
        End If

    End Function

    Protected Overridable Function GetTCDWindowsetShape(ByVal SourceWindowset As AWindowset) As ExtendedShapes
        If IsWindowsetADPSynced(SourceWindowset, ADPSyncLevels.Object) Then
            Return DirectCast(SourceWindowset.ADP, AAdvacnedDrawingParametric).Shape
        Else
        End If

    End Function

    Protected Overridable Function GetTCDWindowShape(ByVal SourceWindow As AWindow) As ExtendedShapes
        If IsWindowADPSynced(SourceWindow, ADPSyncLevels.Object) Then
            Return DirectCast(SourceWindow.ADP, AAdvacnedDrawingParametric).Shape
        Else
        End If

    End Function

    Protected Overridable Function GetTCDADPShape(ByVal SourceADP As AAdvacnedDrawingParametric) As ExtendedShapes

        Return SourceADP.Shape

    End Function


    '***********************************************************************************
    ' Name:    Is TCD Shape
    ' Purpose: Check if the shape on the Window, Windowset, ADP or just ExtendedShape is
    '          found in the TCD.
    ' Object:  Window, Windowset, ADP, ExtendedShapes.
    ' Inputs:  AWindow, Awindowset, AAdvancedDrawingParametric, ExtendedShape
    ' Outputs: Boolean
    ' Result:  Returns whether or not the shape can found in the TCD.
    ' Date 8/26/2010
    '***********************************************************************************
    Private Function IsTCDShape(ByVal SourceWindowGroup As AWindowGroup) As Boolean
        'Here we chek first if the WG ADP must have shapes at the ADP level are synced. (ADP's store extended shapes)
        If IsWindowGroupADPSynced(SourceWindowGroup, ADPSyncLevels.Object) Then
            Return IsTCDShape(DirectCast(SourceWindowGroup.ADP, AAdvacnedDrawingParametric).Shape)
        End If
    End Function

    Private Function IsTCDShape(ByVal SourceWindowset As AWindowset) As Boolean
        'Here we chek first if the windowset must have shapes at the ADP level are synced. (ADP's store extended shapes)
        If IsWindowsetADPSynced(SourceWindowset, ADPSyncLevels.Object) Then
            Return IsTCDShape(DirectCast(SourceWindowset.ADP, AAdvacnedDrawingParametric).Shape)
        End If
        Return IsTCDShape(SourceWindowset.Shape)
    End Function

    Private Function IsTCDShape(ByVal SourceWindow As AWindow) As Boolean
        'Here we chek first if the window must have shapes at the ADP level are synced. (ADP's store extended shapes)
        If IsWindowADPSynced(SourceWindow, ADPSyncLevels.Object) Then
            Return IsTCDShape(DirectCast(SourceWindow.ADP, AAdvacnedDrawingParametric).Shape)
        End If
        Return IsTCDShape(SourceWindow.Shape)
    End Function

    Private Function IsTCDShape(ByVal SourceADP As AAdvacnedDrawingParametric) As Boolean
        Return IsTCDShape(SourceADP.Shape)
    End Function

    Private Function IsTCDShape(ByVal SourceShape As ExtendedShapes) As Boolean
        Return ADimensioningTemplateGenerator.IsKnownTCDShape(SourceShape)
    End Function

    '***********************************************************************************
    ' Name:    Is TCD Dimension
    ' Purpose: Determines if the Dimension is an acceptable type to reRun the TCD with.
    ' Object:  Dimension
    ' Inputs:  Dimension
    ' Outputs: Boolean
    ' Result:  Returns if the Dimension is an acceptable type to reRun the TCD with.
    ' Date 8/26/2010
    '***********************************************************************************
    Private Function IsTCDDimension(ByVal SourceDimension As WeltaRia.Dimension) As Boolean
        Return IsTCDMeasurementType(SourceDimension.MeasurementKind)
    End Function

    Private Function IsTCDMeasurementType(ByVal SourceMeasurementType As ExtendedMeasurementTypes) As Boolean
        Return ADimensioningTemplate.IsTCDMeasurementType(SourceMeasurementType)
    End Function

    '****************************************************************************************************
    ' Name:    ApplyNomenclatureDimensions
    ' Purpose: Reruns the TCD with specific dimension data if certain Nomenclature strings are selected
    ' Object:  WindowGroup
    ' Inputs:  Nomenclature, Selected Dimensions
    ' Outputs:
    ' Result:  Applies dimension data during nomenclature selection, if certain nomenclature strings are present
    ' Date 4/28/2010
    '****************************************************************************************************
    Public Overridable Sub ApplyNomenclatureDimensions(ByVal args As ApplyNomenclatureDimensionsParameters)
        If Not args.WindowGroup Is Nothing Then

            ' Nomenclature dimensions are applied only to groups holding exactly one windowset,
            ' which also makes Item(0) below always valid.
            If args.WindowGroup.WindowSets.Count <> 1 Then
                Exit Sub
            End If
            Dim WorkflowSettings As DimensionWorkflowSettingsTS = DimensionWorkflowSettingsTS.GetSettings(args.WindowGroup)
            Select Case WorkflowSettings.CurrentWorkFlow
                Case DimensionWorkflowSettingsTS.WorkflowTypes.In_Store_Entry
                    Dim CurrentWindowset As AWindowset = args.WindowGroup.WindowSets.Item(0)
                    If Not CurrentWindowset Is Nothing Then
                        ' Door and sidelite structures use the door vendor path and multi-wide
                        ' windows the window vendor path. Any other structure applies nothing,
                        ' though the property bag flag below is still set.
                        Select Case DetermineDoorProductStructure(CurrentWindowset)
                            Case DoorProductStructure.Door, DoorProductStructure.Sidelite, DoorProductStructure.DoorSidelite, DoorProductStructure.SideliteDoor, DoorProductStructure.SideliteDoorSidelite
                                ApplyNomenclatureDimensionsDoorVendor(args, WorkflowSettings)
                            Case DoorProductStructure.MultiWideWindows
                                ApplyNomenclatureDimensionsWindowVendor(args, WorkflowSettings)
                            Case DoorProductStructure.SingleWindow
                                'Check the Callsizes
                                If Not QnAHelpers.UsingWindowsetCallSizes(CurrentWindowset) Then
                                    ApplyNomenclatureDimensionsDoorVendor(args, WorkflowSettings)
                                Else
                                    ApplyNomenclatureDimensionsWindowVendor(args, WorkflowSettings)
                                End If
                        End Select

                    End If

                ' Visual Basic cases do not fall through, so Vendor_Specific runs nothing here.
                ' Only Custom_Only_ICE reaches ApplyInStoreNomenclatureDimensions.
                Case DimensionWorkflowSettingsTS.WorkflowTypes.Vendor_Specific
                Case DimensionWorkflowSettingsTS.WorkflowTypes.Custom_Only_ICE
                    ApplyInStoreNomenclatureDimensions(args, WorkflowSettings)

                Case DimensionWorkflowSettingsTS.WorkflowTypes.Vendor_Lite
                    ApplyNomenclatureDimensionsBasic(args)
            End Select
            ' This flag is set for every workflow once the group has exactly one windowset,
            ' including workflows that applied nothing. Early exits skip it.
            args.WindowGroup.PropertyBag("WindowsetLimitationsMustReferenceWindowset") = True
        End If
    End Sub

End Class
