Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "PreCalculated Variables"
    Partial Private Class WindowInfo_WNAIV473
        Public iPType As WeltaRia.ProductTypes = 0

        ' === New PK caching string ("WindowInfo_WNAIV473") 
        'Precalculated Questions 1 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).

        ' === New PK caching string ("WindowInfo_WNAIV473") 
        'Precalculated Questions 2 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).

        ' === New PK caching string ("WindowInfo_WNAIV473") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            ' With a Nothing window this step returns at once. Its groups, questions and answer
            ' strings all stay Nothing instead of throwing.
            If oWindow Is Nothing Then Exit Sub

            ' This field keeps the window's own group even when the questions below end up coming
            ' from the parent. It can be Nothing while the Q fields are set, so callers should
            ' test the question field, not the group, to know whether an answer exists.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                Q3_DoorPanel_StandardGlazingMethod = Group1_DoorPanel.Questions("Standard Glazing Method")
                Q6_DoorPanel_StandardGlazingType = Group1_DoorPanel.Questions("Standard Glazing Type")
            End If

            ' Only questions still Nothing after the window's own group lookup are searched on the
            ' parent window. An answer given on the unit itself therefore always wins over the
            ' parent unit's answer, and the parent is never consulted for a question the window
            ' already has.
            If Not (oWindow.ParentWindow Is Nothing) Then
                ' tmpQGroup is shared by every parent lookup in this step. Its value is never
                ' copied into a group field, so Group1_DoorPanel only ever reflects the window's
                ' own group.
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", tmpQGroup, Q3_DoorPanel_StandardGlazingMethod)
                If Q6_DoorPanel_StandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Type", tmpQGroup, Q6_DoorPanel_StandardGlazingType)
            End If

            ' Each answer is copied once, here, from CurrentAnswerBackendName. If the answer
            ' changes later, this string goes stale while the Question field still refers to the
            ' question itself. A question found neither on the window nor on the parent leaves its
            ' answer string at Nothing.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            If Not Q3_DoorPanel_StandardGlazingMethod Is Nothing Then Me.QV3_DoorPanel_StandardGlazingMethodAnswer = Q3_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            If Not Q6_DoorPanel_StandardGlazingType Is Nothing Then Me.QV6_DoorPanel_StandardGlazingTypeAnswer = Q6_DoorPanel_StandardGlazingType.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV473") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group4_SidelitePanel Is Nothing Then
                Q5_SidelitePanel_SideliteGlassFamily = Group4_SidelitePanel.Questions("Sidelite Glass Family")
                Q7_SidelitePanel_SideliteStandardGlazingType = Group4_SidelitePanel.Questions("Sidelite Standard Glazing Type")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q5_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpQGroup, Q5_SidelitePanel_SideliteGlassFamily)
                If Q7_SidelitePanel_SideliteStandardGlazingType Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Standard Glazing Type", tmpQGroup, Q7_SidelitePanel_SideliteStandardGlazingType)
            End If

            If Not Q5_SidelitePanel_SideliteGlassFamily Is Nothing Then Me.QV5_SidelitePanel_SideliteGlassFamilyAnswer = Q5_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            If Not Q7_SidelitePanel_SideliteStandardGlazingType Is Nothing Then Me.QV7_SidelitePanel_SideliteStandardGlazingTypeAnswer = Q7_SidelitePanel_SideliteStandardGlazingType.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV473") 
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' The window must be stored before any Init step runs, because every step reads
            ' oWindow and returns early when it is Nothing.
            Me.oWindow = oWindow
            InitOtherFields()
            ' InitQuestions1 and InitQuestions2 fill separate fields and read nothing the other
            ' writes, so their order relative to each other does not matter.
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Caches the series ID, product type, and the door and sidelite glass family answers of one
    ''' window.
    ''' </summary>
    Private Class WindowInfo_WNAIV688
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Both values stay 0 when the window is Nothing, because InitOtherFields returns before
        ''' reading them.
        ''' </summary>
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = 0

        ' === New PK caching string ("WindowInfo_WNAIV688") 
        'Computed Info (Non-Questions) The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to preload info that is Not Likely to change throughout the scope of a BOM or PS Gen script (as opposed to using a callback method, which is meant to track info that might have changed between a given lines of code, i.e. Glass Size)


        ' === New PK caching string ("WindowInfo_WNAIV688") 
        'Precalculated Questions 1 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV688") 
        'Precalculated Questions 2 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV688") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Read once at construction. A later change to the window's series or product type is
            ' not reflected in these fields.
            Me.iSeriesID = Me.oWindow.SeriesID()
            Me.iPType = Me.oWindow.ProductType()

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV688") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQGroup, Q2_DoorPanel_DoorGlassFamily)
            End If

            ' Stays Nothing when "Door Glass Family" exists neither on the window nor on its
            ' parent.
            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV688") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Q4_SidelitePanel_SideliteGlassFamily = Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpQGroup, Q4_SidelitePanel_SideliteGlassFamily)
            End If

            ' Stays Nothing when "Sidelite Glass Family" is found on neither the window nor its
            ' parent.
            If Not Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then Me.QV4_SidelitePanel_SideliteGlassFamilyAnswer = Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV688") 
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' InitOtherFields and the two question steps touch separate fields, so only their
            ' running after oWindow is set matters.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Caches the product type, the door and sidelite glass sizes, and the direct set sidelite
    ''' option of one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV578
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0

        ' === New PK caching string ("WindowInfo_WNAIV578") 
        'Computed Info (Non-Questions) The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to preload info that is Not Likely to change throughout the scope of a BOM or PS Gen script (as opposed to using a callback method, which is meant to track info that might have changed between a given lines of code, i.e. Glass Size)


        ' === New PK caching string ("WindowInfo_WNAIV578") 
        'Precalculated Questions 1 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_GlassSize As WeltaRia.Question
        ''' <summary>
        ''' This glass size answer is a snapshot taken at construction. A glass size changed later
        ''' in the same run is not seen here.
        ''' </summary>
        Public QV2_DoorPanel_GlassSizeAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV578") 
        'Precalculated Questions 2 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group3_SidelitePanel As WeltaRia.QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassSize As WeltaRia.Question
        Public QV4_SidelitePanel_SideliteGlassSizeAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV578") 
        'Precalculated Questions 3 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group5_UnitType As WeltaRia.QuestionGroup
        Public Q6_UnitType_DirectSetSideliteOptions As WeltaRia.Question
        Public QV6_UnitType_DirectSetSideliteOptionsAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV578") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' iPType keeps its declared default of 0 when the window is Nothing.
            Me.iPType = Me.oWindow.ProductType()

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV578") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_GlassSize = Group1_DoorPanel.Questions("Glass Size")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_GlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Size", tmpQGroup, Q2_DoorPanel_GlassSize)
            End If

            If Not Q2_DoorPanel_GlassSize Is Nothing Then Me.QV2_DoorPanel_GlassSizeAnswer = Q2_DoorPanel_GlassSize.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV578") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                ' The sidelite group uses "Sidelite Glass Size", not "Glass Size". The parent
                ' fallback below must name the same group and question.
                Q4_SidelitePanel_SideliteGlassSize = Group3_SidelitePanel.Questions("Sidelite Glass Size")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteGlassSize Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Size", tmpQGroup, Q4_SidelitePanel_SideliteGlassSize)
            End If

            If Not Q4_SidelitePanel_SideliteGlassSize Is Nothing Then Me.QV4_SidelitePanel_SideliteGlassSizeAnswer = Q4_SidelitePanel_SideliteGlassSize.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV578") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            Group5_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group5_UnitType Is Nothing Then
                Q6_UnitType_DirectSetSideliteOptions = Group5_UnitType.Questions("Direct Set Sidelite Options")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q6_UnitType_DirectSetSideliteOptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", tmpQGroup, Q6_UnitType_DirectSetSideliteOptions)
            End If

            ' Stays Nothing if neither the window nor its parent has this Unit Type question.
            If Not Q6_UnitType_DirectSetSideliteOptions Is Nothing Then Me.QV6_UnitType_DirectSetSideliteOptionsAnswer = Q6_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV578") 
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            ' The three question steps are independent, so adding a fourth only needs its own call
            ' here after oWindow is set.
            InitQuestions3()
        End Sub

    End Class


    ''' <summary>
    ''' Caches the series ID and the Glass group glazing method of one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV769
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' These flags start True with their CF_ values False, and nothing in this class changes
        ''' them. Because CF_ is False both before it is computed and after a negative result, only
        ''' the CFNotSet_ flag tells those two states apart.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean

        ' === New PK caching string ("WindowInfo_WNAIV769") 
        'Computed Info (Non-Questions) The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to preload info that is Not Likely to change throughout the scope of a BOM or PS Gen script (as opposed to using a callback method, which is meant to track info that might have changed between a given lines of code, i.e. Glass Size)


        ' === New PK caching string ("WindowInfo_WNAIV769") 
        'Precalculated Questions 1 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        Public QV2_Glass_GlazingMethodAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV769") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' iSeriesID stays 0 for a Nothing window.
            Me.iSeriesID = Me.oWindow.SeriesID()

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV769") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tmpQGroup, Q2_Glass_GlazingMethod)
            End If

            ' Stays Nothing when neither the window nor its parent has "Glazing Method" in the
            ' Glass group.
            If Not Q2_Glass_GlazingMethod Is Nothing Then Me.QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV769") 
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class


    ''' <summary>
    ''' Caches the series ID, the base product type text, the glazing method, the DMA Glass Vintage
    ''' answer and the internal-only additional options answer of one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV768
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' This holds the ToString form of BaseProductType, so comparisons against it are text
        ''' comparisons. It stays Nothing when the window is Nothing.
        ''' </summary>
        Public sBasePType As String
        ''' <summary>
        ''' Same pairing as elsewhere: a False CF_ value means nothing on its own while its
        ''' CFNotSet_ flag is still True.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean

        ' === New PK caching string ("WindowInfo_WNAIV768") 
        'Computed Info (Non-Questions) The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to preload info that is Not Likely to change throughout the scope of a BOM or PS Gen script (as opposed to using a callback method, which is meant to track info that might have changed between a given lines of code, i.e. Glass Size)


        ' === New PK caching string ("WindowInfo_WNAIV768") 
        'Precalculated Questions 1 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        Public QV2_Glass_GlazingMethodAnswer As String

        Public Q5_Glass_DMAGlassVintage As WeltaRia.Question
        Public QV5_Glass_DMAGlassVintageAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV768") 
        'Precalculated Questions 2 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_ShowAdditionalOptionsInternalOnly As WeltaRia.Question
        Public QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV768") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            Me.iSeriesID = Me.oWindow.SeriesID()
            Me.sBasePType = Me.oWindow.BaseProductType.ToString()

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV768") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
                ' Both Glass questions share the same group lookup and the same parent fallback
                ' rule. Either can come from the parent while the other comes from the window.
                Q5_Glass_DMAGlassVintage = Group1_Glass.Questions("DMA Glass Vintage")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tmpQGroup, Q2_Glass_GlazingMethod)
                If Q5_Glass_DMAGlassVintage Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "DMA Glass Vintage", tmpQGroup, Q5_Glass_DMAGlassVintage)
            End If

            If Not Q2_Glass_GlazingMethod Is Nothing Then Me.QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            ' A vintage answer missing on both the window and the parent leaves this string at
            ' Nothing, independently of the glazing method answer.
            If Not Q5_Glass_DMAGlassVintage Is Nothing Then Me.QV5_Glass_DMAGlassVintageAnswer = Q5_Glass_DMAGlassVintage.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV768") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                ' The question text contains two spaces before "(Internal Only)". The parent
                ' fallback below uses the same text, so both lookups must change together or they
                ' will stop agreeing.
                Q4_UnitType_ShowAdditionalOptionsInternalOnly = Group3_UnitType.Questions("Show Additional Options  (Internal Only)")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", tmpQGroup, Q4_UnitType_ShowAdditionalOptionsInternalOnly)
            End If

            If Not Q4_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing Then Me.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q4_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV768") 
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class


    ''' <summary>
    ''' Caches the base product type text and the Glass group glazing method of one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV770
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String

        ' === New PK caching string ("WindowInfo_WNAIV770") 
        'Computed Info (Non-Questions) The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to preload info that is Not Likely to change throughout the scope of a BOM or PS Gen script (as opposed to using a callback method, which is meant to track info that might have changed between a given lines of code, i.e. Glass Size)


        ' === New PK caching string ("WindowInfo_WNAIV770") 
        'Precalculated Questions 1 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        Public QV2_Glass_GlazingMethodAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV770") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Text form of BaseProductType, taken once. It is Nothing for a Nothing window.
            Me.sBasePType = Me.oWindow.BaseProductType.ToString()

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV770") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not Group1_Glass Is Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tmpQGroup, Q2_Glass_GlazingMethod)
            End If

            ' Stays Nothing when the question is found nowhere.
            If Not Q2_Glass_GlazingMethod Is Nothing Then Me.QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV770") 
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class


    ''' <summary>
    ''' This class has no InitOtherFields step, so it carries no series or product type. It holds
    ''' only the door glass family, the door glass strength and the sidelite glass family.
    ''' </summary>
    Private Class WindowInfo_WNAIV471
        Public oWindow As WeltaRia.AWindow

        ' === New PK caching string ("WindowInfo_WNAIV471") 
        'Precalculated Questions 1 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group1_DoorPanel As WeltaRia.QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As WeltaRia.Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        Public Q3_DoorPanel_StandardGlassStrength As WeltaRia.Question
        Public QV3_DoorPanel_StandardGlassStrengthAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV471") 
        'Precalculated Questions 2 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group4_SidelitePanel As WeltaRia.QuestionGroup
        Public Q5_SidelitePanel_SideliteGlassFamily As WeltaRia.Question
        Public QV5_SidelitePanel_SideliteGlassFamilyAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV471") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Q2_DoorPanel_DoorGlassFamily = Group1_DoorPanel.Questions("Door Glass Family")
                ' Glass strength is read from the same Door Panel group as the glass family. Each
                ' falls back to the parent on its own if missing.
                Q3_DoorPanel_StandardGlassStrength = Group1_DoorPanel.Questions("Standard Glass Strength")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", tmpQGroup, Q2_DoorPanel_DoorGlassFamily)
                If Q3_DoorPanel_StandardGlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glass Strength", tmpQGroup, Q3_DoorPanel_StandardGlassStrength)
            End If

            If Not Q2_DoorPanel_DoorGlassFamily Is Nothing Then Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            ' Each answer string is filled only if its own question was found, so one can be set
            ' while the other stays Nothing.
            If Not Q3_DoorPanel_StandardGlassStrength Is Nothing Then Me.QV3_DoorPanel_StandardGlassStrengthAnswer = Q3_DoorPanel_StandardGlassStrength.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV471") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group4_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Not Group4_SidelitePanel Is Nothing Then
                Q5_SidelitePanel_SideliteGlassFamily = Group4_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q5_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", tmpQGroup, Q5_SidelitePanel_SideliteGlassFamily)
            End If

            If Not Q5_SidelitePanel_SideliteGlassFamily Is Nothing Then Me.QV5_SidelitePanel_SideliteGlassFamilyAnswer = Q5_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV471") 
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' No InitOtherFields call here, so only the question fields are ever filled.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Caches the series ID, product type, transom frame material, door glazing method and glass
    ''' strength, operation and venting, and the Glass group glazing method of one window.
    ''' </summary>
    Private Class WindowInfo_WNAIV586
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = 0
        ''' <summary>
        ''' The exterior pair is declared before the interior pair here, but each CF_ value still
        ''' goes with its own CFNotSet_ flag, not with the one next to it.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        'Computed Info (Non-Questions) The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to preload info that is Not Likely to change throughout the scope of a BOM or PS Gen script (as opposed to using a callback method, which is meant to track info that might have changed between a given lines of code, i.e. Glass Size)


        ' === New PK caching string ("WindowInfo_WNAIV586") 
        'Precalculated Questions 1 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As WeltaRia.Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        'Precalculated Questions 2 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group3_DoorPanel As WeltaRia.QuestionGroup
        ''' <summary>
        ''' This door panel "Standard Glazing Method" is a different question from the Glass group
        ''' "Glazing Method" cached as Q9. A window may answer one, both or neither of them.
        ''' </summary>
        Public Q4_DoorPanel_StandardGlazingMethod As WeltaRia.Question
        Public QV4_DoorPanel_StandardGlazingMethodAnswer As String

        Public Q5_DoorPanel_StandardGlassStrength As WeltaRia.Question
        Public QV5_DoorPanel_StandardGlassStrengthAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        'Precalculated Questions 3 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group6_UnitType As WeltaRia.QuestionGroup
        Public Q7_UnitType_OperationVenting As WeltaRia.Question
        Public QV7_UnitType_OperationVentingAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        'Precalculated Questions 4 The Following fields are calculated when the WindowInfo object is first created -- 
        'this is meant to be used to pre-fetch values from questions which we know we will need to know several times 
        'throughout the course of a BOM/PS gen without having to repeatedly query for answers (potentially time consuming).
        Public Group8_Glass As WeltaRia.QuestionGroup
        ''' <summary>
        ''' Looked up in the Glass group, not in Door Panel. Its fallback also searches the parent's
        ''' Glass group.
        ''' </summary>
        Public Q9_Glass_GlazingMethod As WeltaRia.Question
        Public QV9_Glass_GlazingMethodAnswer As String

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            Me.iSeriesID = Me.oWindow.SeriesID()
            ' iSeriesID and iPType both stay 0 when the window is Nothing.
            Me.iPType = Me.oWindow.ProductType()

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                ' The transom frame material is looked up under "Frame" on the parent as well, so
                ' the group name must stay in step with the own-group lookup.
                If Q2_Frame_TransomFrameMaterial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", tmpQGroup, Q2_Frame_TransomFrameMaterial)
            End If

            If Not Q2_Frame_TransomFrameMaterial Is Nothing Then Me.QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Not Group3_DoorPanel Is Nothing Then
                Q4_DoorPanel_StandardGlazingMethod = Group3_DoorPanel.Questions("Standard Glazing Method")
                Q5_DoorPanel_StandardGlassStrength = Group3_DoorPanel.Questions("Standard Glass Strength")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q4_DoorPanel_StandardGlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glazing Method", tmpQGroup, Q4_DoorPanel_StandardGlazingMethod)
                If Q5_DoorPanel_StandardGlassStrength Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Standard Glass Strength", tmpQGroup, Q5_DoorPanel_StandardGlassStrength)
            End If

            If Not Q4_DoorPanel_StandardGlazingMethod Is Nothing Then Me.QV4_DoorPanel_StandardGlazingMethodAnswer = Q4_DoorPanel_StandardGlazingMethod.CurrentAnswerBackendName
            ' Method and strength are resolved separately, so a window may supply one while the
            ' parent supplies the other.
            If Not Q5_DoorPanel_StandardGlassStrength Is Nothing Then Me.QV5_DoorPanel_StandardGlassStrengthAnswer = Q5_DoorPanel_StandardGlassStrength.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions3()
            If oWindow Is Nothing Then Exit Sub

            Group6_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group6_UnitType Is Nothing Then
                ' The slash and the spaces around it are part of the question text and must match
                ' the parent fallback lookup exactly.
                Q7_UnitType_OperationVenting = Group6_UnitType.Questions("Operation / Venting")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q7_UnitType_OperationVenting Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", tmpQGroup, Q7_UnitType_OperationVenting)
            End If

            If Not Q7_UnitType_OperationVenting Is Nothing Then Me.QV7_UnitType_OperationVentingAnswer = Q7_UnitType_OperationVenting.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions4()
            If oWindow Is Nothing Then Exit Sub

            Group8_Glass = oWindow.QuestionGroups("Glass")
            If Not Group8_Glass Is Nothing Then
                Q9_Glass_GlazingMethod = Group8_Glass.Questions("Glazing Method")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim tmpQGroup As WeltaRia.QuestionGroup = Nothing
                If Q9_Glass_GlazingMethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", tmpQGroup, Q9_Glass_GlazingMethod)
            End If

            If Not Q9_Glass_GlazingMethod Is Nothing Then Me.QV9_Glass_GlazingMethodAnswer = Q9_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        ' === New PK caching string ("WindowInfo_WNAIV586") 
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The four question steps fill separate fields and share no state, so their order
            ' among themselves does not matter. All of them depend on oWindow being set first.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub

    End Class

#End Region


End Class
