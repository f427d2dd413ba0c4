' Defines private snapshot classes inside the bill-of-materials script, each built from one
' AWindow and filled once, in its constructor. The constructor stores the window and then runs its
' initialisers in a fixed order: plain window properties first, then one question routine per
' question group, then dimensions where the class has them. Each question routine looks a question
' up by group and question text on the window itself, asks the parent window only when the local
' lookup gave nothing, and copies the current answer's backend name into a string field. Lookups
' that find nothing leave fields at their defaults, so readers see Nothing for an answer that was
' not found and -1 for a dimension that was not found.
Option Explicit On

Imports System.Math
Imports WeltaRia
Imports ZALDETIA.DialogInterface
Imports ZALDETIA.LanguageInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Method: OnBefore_Line19"
    ''' <summary>
    ''' Snapshot of one window's series id, product type, the transom frame material answer from the
    ''' "Frame" group and two answers from the "Unit Type" group. All fields are public and, within
    ''' this class, are written only while the constructor runs.
    ''' </summary>
    Private Class WindowInfo_WNAIV575

#Region "Window Info"
        ''' <summary>
        ''' Source window for every lookup; each initialiser returns at once when it is Nothing, so
        ''' every other field keeps its declared default.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Set to the zero member of ProductTypes, which is also the value it would get without the
        ''' initializer; it stays at zero when oWindow is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)
#End Region

#Region "Value Field"

#End Region

#Region "Boolean Formula Field"
        ''' <summary>
        ''' The flag starts True and the value starts False; nothing in this class changes either
        ''' one.
        ''' </summary>
        Public CFNotSet_isQuestVisibleDoorPanelGlassSize As Boolean = True
        Public CF_isQuestVisibleDoorPanelGlassSize As Boolean
#End Region

#Region "Dimension Field"

#End Region

#Region "Question Field"
        ''' <summary>
        ''' Each question is stored as a group, question and answer set; the answer string stays
        ''' Nothing unless the question is found on this window or on its parent.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperationVenting As Question
        Public QV4_UnitType_OperationVentingAnswer As String
        Public Q5_UnitType_DirectSetSideliteOptions As Question
        Public QV5_UnitType_DirectSetSideliteOptionsAnswer As String
#End Region

#Region "Constructor"
        ''' <summary>
        ''' InitOtherFields has no Try, so an exception it raises leaves the constructor. The two
        ''' question routines catch their own errors, so a failure in the "Frame" lookups does not
        ''' stop the "Unit Type" lookups.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
#End Region

#Region "Initialization"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' With no window, iSeriesID stays 0 and iPType stays at the zero member.
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
            Me.iPType = oWindow.ProductType
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' Example: a child window whose own "Frame" group yields no "Transom Frame Material"
            ' question, but whose parent has one. The local lookup leaves the field Nothing, the
            ' parent branch then asks the parent, and the final check reads the answer from
            ' whichever question was found.
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' An exception from any lookup below jumps to the Catch, so the steps after it in
                ' this routine are skipped. Fields that were already set keep their values.
                Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
                If (Not Me.Group1_Frame Is Nothing) Then
                    Me.Q2_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions.Item("Transom Frame Material")
                End If
                ' The parent is asked only when one exists and the local lookup left the field
                ' Nothing, so a question found on this window always takes precedence over the
                ' parent's.
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    ' A single local that starts as Nothing and is passed in the group position of
                    ' each FindQuestion call in this block.
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q2_Frame_TransomFrameMaterial Is Nothing)) Then
                        ' The question field is passed as the last argument, and the null check
                        ' that follows reads whatever the field holds after the call returns.
                        Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", groupNull, Me.Q2_Frame_TransomFrameMaterial)
                    End If
                End If
                ' The backend name is read once, here. If the answer on the window changes later,
                ' this class does not refresh the field.
                If (Not Me.Q2_Frame_TransomFrameMaterial Is Nothing) Then
                    Me.QV2_Frame_TransomFrameMaterialAnswer = Me.Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                ' Debug.WriteLine is compiled only into DEBUG builds, so in a release build the
                ' exception is dropped with no output and the object is still created.
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV575.InitQuestions1 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' Both "Unit Type" questions come from one group lookup. If the group yields
                ' nothing, both questions go to the parent fallback.
                Me.Group3_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
                If (Not Me.Group3_UnitType Is Nothing) Then
                    Me.Q4_UnitType_OperationVenting = Me.Group3_UnitType.Questions.Item("Operation / Venting")
                    Me.Q5_UnitType_DirectSetSideliteOptions = Me.Group3_UnitType.Questions.Item("Direct Set Sidelite Options")
                End If
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q4_UnitType_OperationVenting Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", groupNull, Me.Q4_UnitType_OperationVenting)
                    End If
                    ' Each question falls back on its own. Finding "Operation / Venting" locally
                    ' does not stop "Direct Set Sidelite Options" from being looked up on the
                    ' parent.
                    If ((Me.Q5_UnitType_DirectSetSideliteOptions Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", groupNull, Me.Q5_UnitType_DirectSetSideliteOptions)
                    End If
                End If
                ' The two answers are copied independently, so one of them can be set while the
                ' other stays Nothing.
                If (Not Me.Q4_UnitType_OperationVenting Is Nothing) Then
                    Me.QV4_UnitType_OperationVentingAnswer = Me.Q4_UnitType_OperationVenting.CurrentAnswerBackendName
                End If
                If (Not Me.Q5_UnitType_DirectSetSideliteOptions Is Nothing) Then
                    Me.QV5_UnitType_DirectSetSideliteOptionsAnswer = Me.Q5_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV575.InitQuestions2 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
#End Region

    End Class
#End Region

#Region "Method: OnBefore_528"
    ''' <summary>
    ''' Snapshot holding only the "Glazing Method" answer from the "Glass" group. It reads no series
    ''' id or product type.
    ''' </summary>
    Private Class WindowInfo_WNAIV771

#Region "Window Info"
        Public oWindow As AWindow
#End Region

#Region "Value Field"

#End Region

#Region "Boolean Formula Field"

#End Region

#Region "Dimension Field"

#End Region

#Region "Question Field"
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
#End Region

#Region "Constructor"
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Only the question routine runs, because this class has no other fields to fill.
            Me.InitQuestions1()
        End Sub
#End Region

#Region "Initialization"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Try
                ' With no window, all three question fields stay Nothing.
                If (Me.oWindow Is Nothing) Then Return
                Me.Group1_Glass = Me.oWindow.QuestionGroups.Item("Glass")
                If (Not Me.Group1_Glass Is Nothing) Then
                    Me.Q2_Glass_GlazingMethod = Me.Group1_Glass.Questions.Item("Glazing Method")
                End If
                ' The parent fallback follows the same rule as the other classes: it is used only
                ' when a parent exists and the local lookup found nothing.
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q2_Glass_GlazingMethod Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", groupNull, Me.Q2_Glass_GlazingMethod)
                    End If
                End If
                ' QV2_Glass_GlazingMethodAnswer stays Nothing when neither this window nor its
                ' parent supplied the question.
                If (Not Me.Q2_Glass_GlazingMethod Is Nothing) Then
                    Me.QV2_Glass_GlazingMethodAnswer = Me.Q2_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV771.InitQuestions1 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
#End Region

    End Class
#End Region

#Region "Method: AssemblyName_OnBefore_574"
    ''' <summary>
    ''' The fullest snapshot here: series id, base product type, product type as text, eight flag
    ''' and value pairs, four dimensions read from the window, and three "Glass" answers.
    ''' </summary>
    Private Class WindowInfo_WNAIV773

#Region "Window Info"
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Read from BaseProductType, which is a separate property from ProductType; ProductType is
        ''' kept only as text, in sPType.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        Public sPType As String
#End Region

#Region "Value Field"

#End Region

#Region "Boolean Formula Field"
        ''' <summary>
        ''' Every value starts False and every matching flag starts True; no code in this class
        ''' assigns any of them.
        ''' </summary>
        Public CFNotSet_IsCallWidth8 As Boolean = True
        Public CF_IsCallWidth8 As Boolean
        Public CFNotSet_IsCallWidth82 As Boolean = True
        Public CF_IsCallWidth82 As Boolean
        Public CFNotSet_IsCallWidth12 As Boolean = True
        Public CF_IsCallWidth12 As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_isQuestVisibleGlassGlassThickness As Boolean = True
        Public CF_isQuestVisibleGlassGlassThickness As Boolean
        Public CFNotSet_isQuestVisibleGlassInteriorPanelGlassThickness As Boolean = True
        Public CF_isQuestVisibleGlassInteriorPanelGlassThickness As Boolean
        Public CFNotSet_isQuestVisibleGlassExteriorPanelGlassThickness As Boolean = True
        Public CF_isQuestVisibleGlassExteriorPanelGlassThickness As Boolean
#End Region

#Region "Dimension Field"
        ''' <summary>
        ''' Each dimension is paired with its value. A value of -1 means the dimension was not
        ''' found, or oWindow was Nothing, because only a found Dimension overwrites it.
        ''' </summary>
        Public D1_FrameWidthFree As Dimension
        Public DV1_FrameWidthValue As Single = -1
        Public D2_CallWidthFree As Dimension
        Public DV2_CallWidthValue As Single = -1
        Public D3_CallHeightFree As Dimension
        Public DV3_CallHeightValue As Single = -1
        Public D4_FrameHeightFree As Dimension
        Public DV4_FrameHeightValue As Single = -1
#End Region

#Region "Question Field"
        Public Group5_Glass As QuestionGroup
        Public Q6_Glass_GlazingMethod As Question
        Public QV6_Glass_GlazingMethodAnswer As String
        Public Q7_Glass_ExteriorPanelGlassType As Question
        Public QV7_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q8_Glass_InteriorPanelGlassType As Question
        Public QV8_Glass_InteriorPanelGlassTypeAnswer As String
#End Region


#Region "Constructor"
        ''' <summary>
        ''' InitDimensions runs last and has its own Try, so a dimension failure leaves the question
        ''' answers already read in place.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitDimensions()
        End Sub
#End Region

#Region "Initialization"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
            Me.iBasePType = oWindow.BaseProductType
            ' Stored as the string form of ProductType rather than as the ProductTypes value
            ' itself.
            Me.sPType = oWindow.ProductType.ToString
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' The three "Glass" questions share one group lookup, but each one gets its own parent
            ' fallback and its own answer copy.
            Try
                If (Me.oWindow Is Nothing) Then Return
                Me.Group5_Glass = Me.oWindow.QuestionGroups.Item("Glass")
                If (Not Me.Group5_Glass Is Nothing) Then
                    Me.Q6_Glass_GlazingMethod = Me.Group5_Glass.Questions.Item("Glazing Method")
                    Me.Q7_Glass_ExteriorPanelGlassType = Me.Group5_Glass.Questions.Item("Exterior Panel Glass Type")
                    Me.Q8_Glass_InteriorPanelGlassType = Me.Group5_Glass.Questions.Item("Interior Panel Glass Type")
                End If
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q6_Glass_GlazingMethod Is Nothing)) Then
                        ' groupNull is reused by all three parent calls in this block and is not
                        ' reset between them.
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", groupNull, Me.Q6_Glass_GlazingMethod)
                    End If
                    If ((Me.Q7_Glass_ExteriorPanelGlassType Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", groupNull, Me.Q7_Glass_ExteriorPanelGlassType)
                    End If
                    If ((Me.Q8_Glass_InteriorPanelGlassType Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", groupNull, Me.Q8_Glass_InteriorPanelGlassType)
                    End If
                End If
                ' Each answer is copied only when its question is found, so any mix of set and
                ' Nothing answers is possible.
                If (Not Me.Q6_Glass_GlazingMethod Is Nothing) Then
                    Me.QV6_Glass_GlazingMethodAnswer = Me.Q6_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
                If (Not Me.Q7_Glass_ExteriorPanelGlassType Is Nothing) Then
                    Me.QV7_Glass_ExteriorPanelGlassTypeAnswer = Me.Q7_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
                End If
                If (Not Me.Q8_Glass_InteriorPanelGlassType Is Nothing) Then
                    Me.QV8_Glass_InteriorPanelGlassTypeAnswer = Me.Q8_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV773.InitQuestions1 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            ' Dimensions are looked up on this window only; unlike questions, they are never
            ' looked for on the parent. Example: "Frame Width" found with Value 36 gives
            ' DV1_FrameWidthValue 36. If "Call Width" is not found, DV2_CallWidthValue stays -1.
            ' If the "Call Height" lookup throws, DV3 and DV4 stay -1 while DV1 and DV2 keep what
            ' they had.
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' The Dimension field is passed to FindDimension and then checked for Nothing, so
                ' the value is read only from a Dimension that the call left in the field.
                Me.oWindow.FindDimension("Frame Width", Me.D1_FrameWidthFree)
                If (Not Me.D1_FrameWidthFree Is Nothing) Then
                    Me.DV1_FrameWidthValue = Me.D1_FrameWidthFree.Value
                End If
                Me.oWindow.FindDimension("Call Width", Me.D2_CallWidthFree)
                If (Not Me.D2_CallWidthFree Is Nothing) Then
                    Me.DV2_CallWidthValue = Me.D2_CallWidthFree.Value
                End If
                ' Each dimension is looked up independently; a failed "Call Height" lookup does
                ' not stop "Frame Height" unless it raises an exception.
                Me.oWindow.FindDimension("Call Height", Me.D3_CallHeightFree)
                If (Not Me.D3_CallHeightFree Is Nothing) Then
                    Me.DV3_CallHeightValue = Me.D3_CallHeightFree.Value
                End If
                Me.oWindow.FindDimension("Frame Height", Me.D4_FrameHeightFree)
                If (Not Me.D4_FrameHeightFree Is Nothing) Then
                    Me.DV4_FrameHeightValue = Me.D4_FrameHeightFree.Value
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV773.InitDimensions Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
#End Region

    End Class
#End Region

#Region "Method: OnBeforeTurnCodeOn"
    ''' <summary>
    ''' Snapshot holding series id, product type as text, two flag and value pairs, and four "Glass"
    ''' answers: glazing method, glass type, and the exterior and interior panel glass types.
    ''' </summary>
    Private Class WindowInfo_WNAIV1134

#Region "Window Info"
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public sPType As String
#End Region

#Region "Value Field"

#End Region

#Region "Boolean Formula Field"
        ''' <summary>
        ''' Both values start False and both flags start True; nothing here assigns them.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
#End Region

#Region "Dimension Field"

#End Region

#Region "Question Field"
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q3_Glass_GlassType As Question
        Public QV3_Glass_GlassTypeAnswer As String
        Public Q4_Glass_ExteriorPanelGlassType As Question
        Public QV4_Glass_ExteriorPanelGlassTypeAnswer As String
        Public Q5_Glass_InteriorPanelGlassType As Question
        Public QV5_Glass_InteriorPanelGlassTypeAnswer As String
#End Region


#Region "Constructor"
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            ' InitOtherFields runs first but does not depend on the questions, and the question
            ' routine does not read what it sets.
            Me.InitQuestions1()
        End Sub
#End Region

#Region "Initialization"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            Me.iSeriesID = oWindow.SeriesID
            ' Kept as text, in the same way as the other classes that use sPType.
            Me.sPType = oWindow.ProductType.ToString
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' The four questions are read from one "Glass" group lookup; if that lookup
                ' throws, none of them is set and none of them reaches the parent fallback.
                Me.Group1_Glass = Me.oWindow.QuestionGroups.Item("Glass")
                If (Not Me.Group1_Glass Is Nothing) Then
                    Me.Q2_Glass_GlazingMethod = Me.Group1_Glass.Questions.Item("Glazing Method")
                    Me.Q3_Glass_GlassType = Me.Group1_Glass.Questions.Item("Glass Type")
                    Me.Q4_Glass_ExteriorPanelGlassType = Me.Group1_Glass.Questions.Item("Exterior Panel Glass Type")
                    Me.Q5_Glass_InteriorPanelGlassType = Me.Group1_Glass.Questions.Item("Interior Panel Glass Type")
                End If
                ' Only questions still Nothing after the local lookup are sent to the parent, one
                ' call each.
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q2_Glass_GlazingMethod Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", groupNull, Me.Q2_Glass_GlazingMethod)
                    End If
                    If ((Me.Q3_Glass_GlassType Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", groupNull, Me.Q3_Glass_GlassType)
                    End If
                    If ((Me.Q4_Glass_ExteriorPanelGlassType Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Exterior Panel Glass Type", groupNull, Me.Q4_Glass_ExteriorPanelGlassType)
                    End If
                    If ((Me.Q5_Glass_InteriorPanelGlassType Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Interior Panel Glass Type", groupNull, Me.Q5_Glass_InteriorPanelGlassType)
                    End If
                End If
                ' Each answer is copied only for a question that was found; unfound ones leave
                ' their answer string as Nothing.
                If (Not Me.Q2_Glass_GlazingMethod Is Nothing) Then
                    Me.QV2_Glass_GlazingMethodAnswer = Me.Q2_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
                If (Not Me.Q3_Glass_GlassType Is Nothing) Then
                    Me.QV3_Glass_GlassTypeAnswer = Me.Q3_Glass_GlassType.CurrentAnswerBackendName
                End If
                If (Not Me.Q4_Glass_ExteriorPanelGlassType Is Nothing) Then
                    Me.QV4_Glass_ExteriorPanelGlassTypeAnswer = Me.Q4_Glass_ExteriorPanelGlassType.CurrentAnswerBackendName
                End If
                If (Not Me.Q5_Glass_InteriorPanelGlassType Is Nothing) Then
                    Me.QV5_Glass_InteriorPanelGlassTypeAnswer = Me.Q5_Glass_InteriorPanelGlassType.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV1134.InitQuestions1 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
#End Region

    End Class
#End Region

#Region "Method: AssemblyName_OnBeforeEvent"
    ''' <summary>
    ''' Snapshot holding product type as text plus the "Glazing Method" and "Glass Type" answers; it
    ''' reads no series id.
    ''' </summary>
    Private Class WindowInfo_WNAIV1136

#Region "Window Info"
        Public oWindow As AWindow
        Public sPType As String
#End Region

#Region "Value Field"

#End Region

#Region "Boolean Formula Field"

#End Region

#Region "Dimension Field"

#End Region

#Region "Question Field"
        Public Group1_Glass As QuestionGroup
        Public Q2_Glass_GlazingMethod As Question
        Public QV2_Glass_GlazingMethodAnswer As String
        Public Q3_Glass_GlassType As Question
        Public QV3_Glass_GlassTypeAnswer As String
#End Region


#Region "Constructor"
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
#End Region

#Region "Initialization"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' With no window, sPType stays Nothing.
            If (oWindow Is Nothing) Then Return
            Me.sPType = oWindow.ProductType.ToString
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' Both questions come from the window's own "Glass" group first; the parent is
                ' consulted only for whichever one is still Nothing.
                Me.Group1_Glass = Me.oWindow.QuestionGroups.Item("Glass")
                If (Not Me.Group1_Glass Is Nothing) Then
                    Me.Q2_Glass_GlazingMethod = Me.Group1_Glass.Questions.Item("Glazing Method")
                    Me.Q3_Glass_GlassType = Me.Group1_Glass.Questions.Item("Glass Type")
                End If
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q2_Glass_GlazingMethod Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", groupNull, Me.Q2_Glass_GlazingMethod)
                    End If
                    If ((Me.Q3_Glass_GlassType Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Glass", "Glass Type", groupNull, Me.Q3_Glass_GlassType)
                    End If
                End If
                ' The two answers are copied independently, so one can be Nothing while the other
                ' is set.
                If (Not Me.Q2_Glass_GlazingMethod Is Nothing) Then
                    Me.QV2_Glass_GlazingMethodAnswer = Me.Q2_Glass_GlazingMethod.CurrentAnswerBackendName
                End If
                If (Not Me.Q3_Glass_GlassType Is Nothing) Then
                    Me.QV3_Glass_GlassTypeAnswer = Me.Q3_Glass_GlassType.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV1136.InitQuestions1 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
#End Region

    End Class
#End Region

#Region "Method: OnBefore"
    ''' <summary>
    ''' Snapshot holding only the "Paint" answer from the "Color / Finish" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV1049

#Region "Window Info"
        Public oWindow As AWindow
#End Region

#Region "Value Field"

#End Region

#Region "Boolean Formula Field"

#End Region

#Region "Dimension Field"

#End Region

#Region "Question Field"
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
#End Region

#Region "Constructor"
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitQuestions1()
        End Sub
#End Region

#Region "Initialization"
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' The group and question texts must match exactly as written, including the slash
                ' and spaces, because the same strings are used for both the local lookup and the
                ' parent lookup.
                Me.Group1_ColorFinish = Me.oWindow.QuestionGroups.Item("Color / Finish")
                If (Not Me.Group1_ColorFinish Is Nothing) Then
                    Me.Q2_ColorFinish_Paint = Me.Group1_ColorFinish.Questions.Item("Paint")
                End If
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q2_ColorFinish_Paint Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", groupNull, Me.Q2_ColorFinish_Paint)
                    End If
                End If
                ' QV2_ColorFinish_PaintAnswer stays Nothing when the question was not found on
                ' this window or its parent, or when an earlier step threw.
                If (Not Me.Q2_ColorFinish_Paint Is Nothing) Then
                    Me.QV2_ColorFinish_PaintAnswer = Me.Q2_ColorFinish_Paint.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV1049.InitQuestions1 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
#End Region

    End Class
#End Region

#Region "Method: OnBeforeEvent_wnai627"
    ''' <summary>
    ''' Snapshot holding the product type enum, two flag and value pairs, and eleven answers spread
    ''' over the "Door Panel", "Unit Type" and "Sidelite Panel" groups.
    ''' </summary>
    Private Class WindowInfo_WNAIV616

#Region "Window Info"
        Public oWindow As AWindow
        Public iPType As ProductTypes = CType(0, ProductTypes)
#End Region

#Region "Value Field"

#End Region

#Region "Boolean Formula Field"
        ''' <summary>
        ''' Both values start False and both flags start True, and nothing in this class assigns
        ''' them.
        ''' </summary>
        Public CFNotSet_IsGlassMouldingShaped As Boolean = True
        Public CF_IsGlassMouldingShaped As Boolean
        Public CFNotSet_IsGlassMouldingIncluded As Boolean = True
        Public CF_IsGlassMouldingIncluded As Boolean
#End Region

#Region "Dimension Field"

#End Region

#Region "Question Field"
        ''' <summary>
        ''' Fields are listed by group, not by number. Q5, Q6 and Q11 belong to "Door Panel", Q4 to
        ''' "Unit Type", and Q8, Q9, Q10 and Q12 to "Sidelite Panel".
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassSize As Question
        Public QV2_DoorPanel_GlassSizeAnswer As String
        Public Q5_DoorPanel_SteelSlabStyle As Question
        Public QV5_DoorPanel_SteelSlabStyleAnswer As String
        Public Q6_DoorPanel_FiberglassSlabStyle As Question
        Public QV6_DoorPanel_FiberglassSlabStyleAnswer As String
        Public Q11_DoorPanel_GlassMoulding As Question
        Public QV11_DoorPanel_GlassMouldingAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_SlabMaterial As Question
        Public QV4_UnitType_SlabMaterialAnswer As String
        Public Group7_SidelitePanel As QuestionGroup
        Public Q8_SidelitePanel_SideliteGlassSize As Question
        Public QV8_SidelitePanel_SideliteGlassSizeAnswer As String
        Public Q9_SidelitePanel_SteelSideliteStyle As Question
        Public QV9_SidelitePanel_SteelSideliteStyleAnswer As String
        Public Q10_SidelitePanel_FiberglassSideliteStyle As Question
        Public QV10_SidelitePanel_FiberglassSideliteStyleAnswer As String
        Public Q12_SidelitePanel_SideliteGlassMoulding As Question
        Public QV12_SidelitePanel_SideliteGlassMouldingAnswer As String
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Each group has its own routine with its own Try, so a failure in the door panel lookups
        ''' still lets the unit type and sidelite lookups run.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
#End Region

#Region "Initialization"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then Return
            ' Only the product type enum is read here; with no window it stays at the zero member.
            Me.iPType = oWindow.ProductType
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' The four door panel questions share this one group lookup.
                Me.Group1_DoorPanel = Me.oWindow.QuestionGroups.Item("Door Panel")
                If (Not Me.Group1_DoorPanel Is Nothing) Then
                    Me.Q2_DoorPanel_GlassSize = Me.Group1_DoorPanel.Questions.Item("Glass Size")
                    Me.Q5_DoorPanel_SteelSlabStyle = Me.Group1_DoorPanel.Questions.Item("Steel Slab Style")
                    Me.Q6_DoorPanel_FiberglassSlabStyle = Me.Group1_DoorPanel.Questions.Item("Fiberglass Slab Style")
                    Me.Q11_DoorPanel_GlassMoulding = Me.Group1_DoorPanel.Questions.Item("Glass Moulding")
                End If
                ' Each of the four questions falls back to the parent on its own, so some can come
                ' from this window and others from the parent.
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q2_DoorPanel_GlassSize Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", groupNull, Me.Q2_DoorPanel_GlassSize)
                    End If
                    If ((Me.Q5_DoorPanel_SteelSlabStyle Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Steel Slab Style", groupNull, Me.Q5_DoorPanel_SteelSlabStyle)
                    End If
                    If ((Me.Q6_DoorPanel_FiberglassSlabStyle Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Fiberglass Slab Style", groupNull, Me.Q6_DoorPanel_FiberglassSlabStyle)
                    End If
                    If ((Me.Q11_DoorPanel_GlassMoulding Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", groupNull, Me.Q11_DoorPanel_GlassMoulding)
                    End If
                End If
                ' Answers are copied in field order. An exception while reading one of them skips
                ' the ones after it but keeps those already copied.
                If (Not Me.Q2_DoorPanel_GlassSize Is Nothing) Then
                    Me.QV2_DoorPanel_GlassSizeAnswer = Me.Q2_DoorPanel_GlassSize.CurrentAnswerBackendName
                End If
                If (Not Me.Q5_DoorPanel_SteelSlabStyle Is Nothing) Then
                    Me.QV5_DoorPanel_SteelSlabStyleAnswer = Me.Q5_DoorPanel_SteelSlabStyle.CurrentAnswerBackendName
                End If
                If (Not Me.Q6_DoorPanel_FiberglassSlabStyle Is Nothing) Then
                    Me.QV6_DoorPanel_FiberglassSlabStyleAnswer = Me.Q6_DoorPanel_FiberglassSlabStyle.CurrentAnswerBackendName
                End If
                If (Not Me.Q11_DoorPanel_GlassMoulding Is Nothing) Then
                    Me.QV11_DoorPanel_GlassMouldingAnswer = Me.Q11_DoorPanel_GlassMoulding.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV616.InitQuestions1 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' "Unit Type" holds only "Slab Material" in this class, so this routine sets at
                ' most one answer.
                Me.Group3_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
                If (Not Me.Group3_UnitType Is Nothing) Then
                    Me.Q4_UnitType_SlabMaterial = Me.Group3_UnitType.Questions.Item("Slab Material")
                End If
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q4_UnitType_SlabMaterial Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", groupNull, Me.Q4_UnitType_SlabMaterial)
                    End If
                End If
                If (Not Me.Q4_UnitType_SlabMaterial Is Nothing) Then
                    Me.QV4_UnitType_SlabMaterialAnswer = Me.Q4_UnitType_SlabMaterial.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV616.InitQuestions2 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            Try
                If (Me.oWindow Is Nothing) Then Return
                ' The sidelite questions follow the same sequence: local group lookup, parent
                ' fallback for any still Nothing, then answer copies.
                Me.Group7_SidelitePanel = Me.oWindow.QuestionGroups.Item("Sidelite Panel")
                If (Not Me.Group7_SidelitePanel Is Nothing) Then
                    Me.Q8_SidelitePanel_SideliteGlassSize = Me.Group7_SidelitePanel.Questions.Item("Sidelite Glass Size")
                    Me.Q9_SidelitePanel_SteelSideliteStyle = Me.Group7_SidelitePanel.Questions.Item("Steel Sidelite Style")
                    Me.Q10_SidelitePanel_FiberglassSideliteStyle = Me.Group7_SidelitePanel.Questions.Item("Fiberglass Sidelite Style")
                    Me.Q12_SidelitePanel_SideliteGlassMoulding = Me.Group7_SidelitePanel.Questions.Item("Sidelite Glass Moulding")
                End If
                If ((Not Me.oWindow.ParentWindow Is Nothing)) Then
                    Dim groupNull As QuestionGroup = Nothing
                    If ((Me.Q8_SidelitePanel_SideliteGlassSize Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", groupNull, Me.Q8_SidelitePanel_SideliteGlassSize)
                    End If
                    If ((Me.Q9_SidelitePanel_SteelSideliteStyle Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Steel Sidelite Style", groupNull, Me.Q9_SidelitePanel_SteelSideliteStyle)
                    End If
                    If ((Me.Q10_SidelitePanel_FiberglassSideliteStyle Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Fiberglass Sidelite Style", groupNull, Me.Q10_SidelitePanel_FiberglassSideliteStyle)
                    End If
                    If ((Me.Q12_SidelitePanel_SideliteGlassMoulding Is Nothing)) Then
                        Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", groupNull, Me.Q12_SidelitePanel_SideliteGlassMoulding)
                    End If
                End If
                ' Each sidelite answer stays Nothing unless its question was found on this window
                ' or on its parent.
                If (Not Me.Q8_SidelitePanel_SideliteGlassSize Is Nothing) Then
                    Me.QV8_SidelitePanel_SideliteGlassSizeAnswer = Me.Q8_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName
                End If
                If (Not Me.Q9_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                    Me.QV9_SidelitePanel_SteelSideliteStyleAnswer = Me.Q9_SidelitePanel_SteelSideliteStyle.CurrentAnswerBackendName
                End If
                If (Not Me.Q10_SidelitePanel_FiberglassSideliteStyle Is Nothing) Then
                    Me.QV10_SidelitePanel_FiberglassSideliteStyleAnswer = Me.Q10_SidelitePanel_FiberglassSideliteStyle.CurrentAnswerBackendName
                End If
                If (Not Me.Q12_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                    Me.QV12_SidelitePanel_SideliteGlassMouldingAnswer = Me.Q12_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
                End If
            Catch oEx As Exception
                Debug.WriteLine(String.Concat("BillOfMaterials.WindowInfo_WNAIV616.InitQuestions3 Error: " & oEx.Message & System.Environment.NewLine & oEx.StackTrace))
            End Try
        End Sub
#End Region

    End Class
#End Region

#Region "Method: OnBeforeEvent_wnaiv1117"
    Partial Private Class WindowInfo_WNAIV909

#Region "Window Info"
        ''' <summary>
        ''' iPType has no initializer, so it starts at the zero member of ProductTypes, the same
        ''' starting value as the explicitly initialised fields in the other classes.
        ''' </summary>
        Public oWindow As AWindow
        Public iPType As ProductTypes
#End Region

#Region "Value Field"

#End Region

#Region "Boolean Formula Field"

#End Region

#Region "Dimension Field"

#End Region

#Region "Question Field"
        ''' <summary>
        ''' Holds the "Glass Moulding" and "Sidelite Glass Moulding" questions and answer strings,
        ''' which start as Nothing.
        ''' </summary>
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassMoulding As Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String
#End Region

#Region "Initialization"
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            ' Returns without change when oWindow is Nothing; otherwise it copies only the product
            ' type enum.
            If (oWindow Is Nothing) Then Return
            Me.iPType = oWindow.ProductType
        End Sub

#End Region

    End Class
#End Region

End Class
