' Holds small per-window snapshot classes, each built from a WeltaRia.AWindow, that copy selected
' window properties and question answers into public fields so later code can read them without
' going back to the window. Each constructor stores the window, then runs InitOtherFields for
' series and product-type values, then InitQuestions1 where a class has one. Both steps return at
' once when the window is Nothing, so the fields keep their initial values. Question lookups
' search the window's own named group first and fall back to the parent window only when that
' fails and a parent exists. Values are read once, so a snapshot does not follow later changes to
' the window.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Variables"

    Partial Private Class WindowInfo_WNAIE885
        
        ''' <summary>
        ''' Resolves the 'Operating Panel (Exterior View)' question in two stages, first the
        ''' window's own 'Unit Type' group and then the parent's FindQuestion, and caches its
        ''' answer. Example: the window lacks the group but its parent has it. Group1_UnitType ends
        ''' as Nothing, the question comes from the parent, and the answer field holds that
        ''' question's CurrentAnswerBackendName.
        ''' </summary>
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            ' With no window there is nothing to search, so every field below keeps its prior
            ' value, which is Nothing on a fresh instance.
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' Group and question names are matched as literal strings, so renaming either in the
            ' window definition makes this lookup miss and sends control to the parent search
            ' below.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                ' This line only runs when the group was found. A missing group leaves the
                ' question field Nothing, which is exactly the state that lets the parent fallback
                ' run.
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            ' The fallback needs a parent. A top-level window that lacks the group or question
            ' ends with the answer field still Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                ' oGroup is a local passed to FindQuestion beside the question field, and nothing
                ' reads it afterwards. Group1_UnitType therefore keeps the result of the window's
                ' own lookup, even when the parent supplies the question.
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                ' The parent is consulted only when the local search came back empty, so a
                ' question present in both places always resolves to the window's own copy.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' This guard covers both failed paths. Readers of the answer field must expect Nothing
            ' when the question exists in neither place.
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                ' Only the backend name string is copied. The Question reference kept above can be
                ' read again if a value newer than construction time is needed.
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Me.oWindow is required because the parameter shadows the field. Without Me, the
        ''' assignment would set the parameter to itself and leave the field Nothing, so both Init
        ''' calls would return immediately.
        ''' </summary>
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Captures a window's series ID, its base product type and the 'Operating Panel (Exterior
    ''' View)' answer, using the same own-group-then-parent search as WindowInfo_WNAIE885.
    ''' </summary>
    Private Class WindowInfo_WNAIE883
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Stays 0 when no window is supplied, so a 0 here cannot be told apart from a window whose
        ''' SeriesID is 0.
        ''' </summary>
        Public iSeriesID As Integer
        ''' <summary>
        ''' Field initializers run before the constructor body. With a Nothing window,
        ''' InitOtherFields returns before overwriting this, so the New value is what remains.
        ''' </summary>
        Public iBasePType As New WeltaRia.ProductTypes()
        ''' <summary>
        ''' Holds only the group found on this window itself. It stays Nothing when the question was
        ''' reached through the parent.
        ''' </summary>
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        ''' <summary>
        ''' Nothing until InitQuestions1 finds the question anywhere. Otherwise it is the backend
        ''' name of the answer current at construction.
        ''' </summary>
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As System.String
        
        ''' <summary>
        ''' Copies the two identifying window properties directly. Unlike the question lookup, there
        ''' is no parent fallback here.
        ''' </summary>
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        
        ''' <summary>
        ''' Same search order as WindowInfo_WNAIE885: own 'Unit Type' group, then parent
        ''' FindQuestion, then the answer copy.
        ''' </summary>
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                ' Skipping the parent when the local lookup succeeded keeps the parent's question
                ' from replacing a locally found one.
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' The two Init calls write disjoint fields, series and base type versus group, question
        ''' and answer, so swapping their order would not change any result here.
        ''' </summary>
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Same fields and construction as WindowInfo_WNAIE883, bound to whichever window is passed in.
    ''' </summary>
    Private Class WindowInfo_WNAIE884
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iBasePType As New WeltaRia.ProductTypes()
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            ' Keeps the typed base product type rather than its string form, so comparisons
            ' against it use ProductTypes values, not text.
            iBasePType = oWindow.BaseProductType
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' If this window's group labels the question differently, the index misses. The parent
            ' may then supply its own 'Unit Type' question instead.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' The window reference is kept after construction, so code holding this object can still
        ''' reach the live window beyond the cached fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Reads the 'Anodized Sill Extension' question from the 'Frame' group with the same
    ''' own-then-parent order. The class has no InitOtherFields, so no series or product-type values
    ''' are captured.
    ''' </summary>
    Private Class WindowInfo_WNAIE866
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_AnodizedSillExtension As WeltaRia.Question
        Public QV2_Frame_AnodizedSillExtensionAnswer As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' The group name here is 'Frame', not 'Unit Type'. A parent search below uses the same
            ' pair of names, so both levels must use these exact labels.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Frame_AnodizedSillExtension Is Nothing Then
                    ' Runs only when the window has a parent and its own 'Frame' lookup left the
                    ' question Nothing.
                    oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", oGroup, Q2_Frame_AnodizedSillExtension)
                End If
            End If
            If Q2_Frame_AnodizedSillExtension IsNot Nothing Then
                ' When neither the window nor its parent yields the question,
                ' QV2_Frame_AnodizedSillExtensionAnswer stays Nothing.
                QV2_Frame_AnodizedSillExtensionAnswer = Q2_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If
        End Sub
        
        ''' <summary>
        ''' Only the question step runs, so after construction the object holds the window, the
        ''' group, the question and the answer string, and nothing else.
        ''' </summary>
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Captures the window's product type and the text form of its base product type. No questions
    ''' are looked up.
    ''' </summary>
    Private Class WindowInfo_WNAIE752
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Keeps its New value when the window is Nothing, because InitOtherFields exits before
        ''' reassigning it.
        ''' </summary>
        Public iPType As New WeltaRia.ProductTypes()
        ''' <summary>
        ''' Nothing when no window was given, so string comparisons against it must allow for
        ''' Nothing.
        ''' </summary>
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            ' Only the ToString result is kept, so later checks work on text and depend on how
            ' ProductTypes formats itself.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Same two fields and the same reads as WindowInfo_WNAIE752.
    ''' </summary>
    Private Class WindowInfo_WNAIE832
        Public oWindow As WeltaRia.AWindow
        Public iPType As New WeltaRia.ProductTypes()
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            ' The product type keeps its typed value while the base type is reduced to text, so
            ' the two fields cannot be compared to each other directly.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Captures nothing but the base product type's text form.
    ''' </summary>
    Private Class WindowInfo_WNAIE921
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' Runs only when a window was given; otherwise sBasePType stays Nothing rather than an
            ' empty string.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Same series, base type and 'Operating Panel (Exterior View)' snapshot as
    ''' WindowInfo_WNAIE883.
    ''' </summary>
    Private Class WindowInfo_WNAIE889
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iBasePType As New WeltaRia.ProductTypes()
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    ' The question field itself is the argument here, so whatever FindQuestion
                    ' leaves in it is what the check below sees.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' Both Init calls share the same null guard, so a Nothing window gives an object whose
            ' only New-initialized field is iBasePType.
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Same snapshot layout as WindowInfo_WNAIE889.
    ''' </summary>
    Private Class WindowInfo_WNAIE890
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iBasePType As New WeltaRia.ProductTypes()
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                ' Read once here; a later change of answer on the question is not mirrored into
                ' this string.
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Same snapshot layout as WindowInfo_WNAIE889, for the window it is built on.
    ''' </summary>
    Private Class WindowInfo_WNAIE888
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iBasePType As New WeltaRia.ProductTypes()
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            ' A window whose parent is Nothing gets no second chance at the question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Same snapshot layout as WindowInfo_WNAIE889.
    ''' </summary>
    Private Class WindowInfo_WNAIE886
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iBasePType As New WeltaRia.ProductTypes()
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' Group1_UnitType is assigned on every non-null window, even when the result is
            ' Nothing. A missing group is recorded rather than skipped.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Same snapshot layout as WindowInfo_WNAIE889.
    ''' </summary>
    Private Class WindowInfo_WNAIE887
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iBasePType As New WeltaRia.ProductTypes()
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV2_UnitType_OperatingPanelExteriorViewAnswer As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
            iBasePType = oWindow.BaseProductType
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' When FindQuestion left the question Nothing, this guard skips the answer read.
            If Q2_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Captures only the window's series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIE746
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            ' The single value read. With a Nothing window iSeriesID stays 0.
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Series-ID-only snapshot, like WindowInfo_WNAIE746.
    ''' </summary>
    Private Class WindowInfo_WNAIE749
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Series-ID-only snapshot, like WindowInfo_WNAIE746.
    ''' </summary>
    Private Class WindowInfo_WNAIE748
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Series-ID-only snapshot, like WindowInfo_WNAIE746.
    ''' </summary>
    Private Class WindowInfo_WNAIE759
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Series-ID-only snapshot, like WindowInfo_WNAIE746.
    ''' </summary>
    Private Class WindowInfo_WNAIE757
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iSeriesID = oWindow.SeriesID
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Product type plus base-type text, the same pair as WindowInfo_WNAIE752.
    ''' </summary>
    Private Class WindowInfo_WNAIE806
        Public oWindow As WeltaRia.AWindow
        Public iPType As New WeltaRia.ProductTypes()
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Product type plus base-type text, the same pair as WindowInfo_WNAIE752.
    ''' </summary>
    Private Class WindowInfo_WNAIE807
        Public oWindow As WeltaRia.AWindow
        Public iPType As New WeltaRia.ProductTypes()
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Product type plus base-type text, the same pair as WindowInfo_WNAIE752.
    ''' </summary>
    Private Class WindowInfo_WNAIE808
        Public oWindow As WeltaRia.AWindow
        Public iPType As New WeltaRia.ProductTypes()
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Product type plus base-type text, the same pair as WindowInfo_WNAIE752.
    ''' </summary>
    Private Class WindowInfo_WNAIE809
        Public oWindow As WeltaRia.AWindow
        Public iPType As New WeltaRia.ProductTypes()
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Product type plus base-type text, the same pair as WindowInfo_WNAIE752.
    ''' </summary>
    Private Class WindowInfo_WNAIE810
        Public oWindow As WeltaRia.AWindow
        Public iPType As New WeltaRia.ProductTypes()
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Product type plus base-type text, the same pair as WindowInfo_WNAIE752.
    ''' </summary>
    Private Class WindowInfo_WNAIE937
        Public oWindow As WeltaRia.AWindow
        Public iPType As New WeltaRia.ProductTypes()
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    ''' <summary>
    ''' Base-type text only, like WindowInfo_WNAIE921.
    ''' </summary>
    Private Class WindowInfo_WNAIE828
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As System.String
        
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub
        
        <WeltaRia.JitInPKCaching()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
        
    End Class
    
    Partial Private Class WindowInfo_WNAIE622
        ''' <summary>
        ''' Holds product type, base type and configuration, plus several 'Frame' and 'Color/Finish'
        ''' questions. Each Question field sits beside a String named for its answer, following the
        ''' Q/QV pairing that the classes above fill in InitQuestions1.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Declared without New, so with a Nothing window this keeps the default for its type
        ''' rather than a constructed instance.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes
        Public iBasePType As WeltaRia.ProductTypes
        ''' <summary>
        ''' Among the classes here, only this one captures the window's ProductConfiguration.
        ''' </summary>
        Public iPConf As WeltaRia.ProductConfigurations
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As System.String
        Public Q3_Frame_PVCMultipurposemoulding As WeltaRia.Question
        Public QV3_Frame_PVCMultipurposemouldingAnswer As System.String
        Public Q4_Frame_FrameThickness As WeltaRia.Question
        Public QV4_Frame_FrameThicknessAnswer As System.String
        Public Q5_Frame_JambWidth As WeltaRia.Question
        Public QV5_Frame_JambWidthAnswer As System.String
        ''' <summary>
        ''' The number suffixes interleave groups: Q8 and Q9 are Frame questions, while Q7 below
        ''' belongs to Group6, so the numbers do not say which group a question comes from.
        ''' </summary>
        Public Q8_Frame_TransomFrameMaterial As WeltaRia.Question
        Public QV8_Frame_TransomFrameMaterialAnswer As System.String
        Public Q9_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV9_Frame_InteriorFrameMaterialAnswer As System.String
        ''' <summary>
        ''' A second group is held here, so lookups in this class span two group names, 'Frame' and
        ''' the color-finish group.
        ''' </summary>
        Public Group6_ColorFinish As WeltaRia.QuestionGroup
        Public Q7_ColorFinish_FrameOptionsColor As WeltaRia.Question
        Public QV7_ColorFinish_FrameOptionsColorAnswer As System.String
        
        ''' <summary>
        ''' Reads all three product values in one pass. The null guard leaves all three at their
        ''' type defaults, since none has an initializer.
        ''' </summary>
        <WeltaRia.JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Exit Sub
            End If
            iPType = oWindow.ProductType
            iBasePType = oWindow.BaseProductType
            ' Stored in iPConf, the only ProductConfigurations field among the classes here.
            iPConf = oWindow.ProductConfiguration
        End Sub
        
    End Class

#End Region
    
End Class
