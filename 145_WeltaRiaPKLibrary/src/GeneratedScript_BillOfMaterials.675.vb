Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Private Class WindowInfo Declarations and Constructors"

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE89 -- Group Frame Questions Interior Frame Material, Custom Interior Jamb Extension Width"
    Private Partial Class WindowInfo_WNPE89
        ''' <summary>
        ''' Stays -1 when the jamb extension width question is found neither on this window nor
        ''' on its parent. So -1 means "no value" and cannot be confused with a real answer of
        ''' 0.
        ''' </summary>
        Public QV3_Frame_CustomInteriorJambExtensionWidthFloatValue As Single = -1

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            ' With no window, every field keeps its declared start value: questions and
            ' answers stay Nothing and the width stays -1.
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            'initialize questions
            If Not Me.Group1_Frame Is Nothing Then
                ' When the Frame group is Nothing, neither question is set here, and both fall
                ' through to the parent search below.
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions.Item("Interior Frame Material")
                Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric = Me.Group1_Frame.Questions.Item("Custom Interior Jamb Extension Width")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' The group returned with each question is never read after these calls. One
                ' variable can serve every lookup in this block, and whatever it holds between
                ' calls does not change which question is stored.
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' The parent is searched only for a question that this window's own Frame
                    ' group did not supply. A question on the window itself therefore always
                    ' wins over the parent's question of the same name.
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", oDummyQGWhichWeDontCareAbout, Me.Q2_Frame_InteriorFrameMaterial)
                End If
                If Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then
                    ' The group and question names here repeat those used in the window's own
                    ' lookup above. Change both together, or the parent fallback will search
                    ' for a different question than the first lookup.
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Custom Interior Jamb Extension Width", oDummyQGWhichWeDontCareAbout, Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            ' The width is read once, here. If the answer changes after construction, this
            ' field still holds the old value. When the question is absent, the -1 start value
            ' is left in place.
            If Not Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric Is Nothing Then Me.QV3_Frame_CustomInteriorJambExtensionWidthFloatValue = Me.Q3_Frame_CustomInteriorJambExtensionWidthFreeNumeric.CurrentFloatValue
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' The window must be stored before the init call, because InitQuestions1 reads
            ' only Me.oWindow. Reversing these two lines would leave every field at its start
            ' value.
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE94, other fields:ProductType -- Group Frame Questions Interior Frame Material, Exterior Frame Material"
    ''' <summary>
    ''' Snapshot for WNPE94 of the product type plus interior and exterior frame material. Each
    ''' question comes from this window's Frame group, or else from the parent's. The answers
    ''' are backend names read at construction.
    ''' </summary>
    Private Class WindowInfo_WNPE94
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Assigning Nothing gives the type's default value. iPType keeps that default when the
        ''' window is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = Nothing
        ''' <summary>
        ''' Flags come in pairs. The NotSet flag starts True and the CF_ flag starts False, so a
        ''' False CF_ value means nothing until its NotSet partner is False. Keep each pair
        ''' together when adding or removing one.
        ''' </summary>
        Public CFNotSet_HasOutswingMainWindow As Boolean = True
        Public CF_HasOutswingMainWindow As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String
        Public Q3_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV3_Frame_ExteriorFrameMaterialAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Copied once, so a later change to the window's product type is not seen through
            ' this field.
            Me.iPType = Me.oWindow.ProductType
        End Sub

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            'initialize questions
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions.Item("Interior Frame Material")
                Me.Q3_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions.Item("Exterior Frame Material")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", oDummyQGWhichWeDontCareAbout, Me.Q2_Frame_InteriorFrameMaterial)
                End If
                If Me.Q3_Frame_ExteriorFrameMaterial Is Nothing Then
                    ' Only a question still Nothing after the window's own group lookup is
                    ' searched for on the parent.
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oDummyQGWhichWeDontCareAbout, Me.Q3_Frame_ExteriorFrameMaterial)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            ' Each answer is guarded on its own, so one material can be filled while the other
            ' stays Nothing.
            If Not Me.Q3_Frame_ExteriorFrameMaterial Is Nothing Then Me.QV3_Frame_ExteriorFrameMaterialAnswer = Me.Q3_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize other fields, groups, questions, other fields
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE61 -- Group Screen Questions Screen Option"
    ''' <summary>
    ''' Snapshot for WNPE61 of the Screen Option answer, taken from this window's Screen group
    ''' or else the parent's. QV2 stays Nothing when neither one yields the question.
    ''' </summary>
    Private Class WindowInfo_WNPE61
        Public oWindow As WeltaRia.AWindow
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            'initialize questions
            If Not Me.Group1_Screen Is Nothing Then
                Me.Q2_Screen_ScreenOption = Me.Group1_Screen.Questions.Item("Screen Option")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Screen_ScreenOption Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oDummyQGWhichWeDontCareAbout, Me.Q2_Screen_ScreenOption)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Screen_ScreenOption Is Nothing Then Me.QV2_Screen_ScreenOptionAnswer = Me.Q2_Screen_ScreenOption.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE65 -- "
    ''' <summary>
    ''' Holds only the window and one flag pair for WNPE65. No question is read, so constructing
    ''' it reads nothing from the window.
    ''' </summary>
    Private Class WindowInfo_WNPE65
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Starts True to show that the paired CF_ value has not been worked out. CF_ reads
        ''' False until then.
        ''' </summary>
        Public CFNotSet_ICAP526 As Boolean = True
        Public CF_ICAP526 As Boolean

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE66, other fields: SeriesID ProductType BaseProductType -- Group Screen Questions Screen Option, Screen Side; Group Unit Type Questions Operating Panel (Exterior View)"
    ''' <summary>
    ''' Snapshot for WNPE66 of series, product type and base product type, the Screen Option and
    ''' Screen Side answers, and the Operating Panel (Exterior View) answer from the Unit Type
    ''' group. Each question falls back to the parent separately.
    ''' </summary>
    Private Class WindowInfo_WNPE66
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Left at 0 when the window is Nothing, so 0 here can mean either no window or a
        ''' series ID of 0.
        ''' </summary>
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = Nothing
        Public iBasePType As WeltaRia.ProductTypes = Nothing
        ''' <summary>
        ''' Starts True until the paired CF_ value is worked out. CF_ reads False before then.
        ''' </summary>
        Public CFNotSet_isInstMid24111S As Boolean = True
        Public CF_isInstMid24111S As Boolean
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String
        Public Q5_Screen_ScreenSide As WeltaRia.Question
        Public QV5_Screen_ScreenSideAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As WeltaRia.Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.iPType = Me.oWindow.ProductType
            Me.iBasePType = Me.oWindow.BaseProductType
        End Sub

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            'initialize questions
            If Not Me.Group1_Screen Is Nothing Then
                Me.Q2_Screen_ScreenOption = Me.Group1_Screen.Questions.Item("Screen Option")
                ' Option and side are looked up separately. A window can supply one itself and
                ' take the other from the parent.
                Me.Q5_Screen_ScreenSide = Me.Group1_Screen.Questions.Item("Screen Side")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Screen_ScreenOption Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oDummyQGWhichWeDontCareAbout, Me.Q2_Screen_ScreenOption)
                End If
                If Me.Q5_Screen_ScreenSide Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", oDummyQGWhichWeDontCareAbout, Me.Q5_Screen_ScreenSide)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Screen_ScreenOption Is Nothing Then Me.QV2_Screen_ScreenOptionAnswer = Me.Q2_Screen_ScreenOption.CurrentAnswerBackendName
            If Not Me.Q5_Screen_ScreenSide Is Nothing Then Me.QV5_Screen_ScreenSideAnswer = Me.Q5_Screen_ScreenSide.CurrentAnswerBackendName
        End Sub

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group3_UnitType = Me.oWindow.QuestionGroups.Item("Unit Type")
            'initialize questions
            If Not Me.Group3_UnitType Is Nothing Then
                ' This lookup has its own method because it uses a different group, so a
                ' missing Screen group does not stop it.
                Me.Q4_UnitType_OperatingPanelExteriorView = Me.Group3_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' A separate variable for this method. Its value is discarded, the same as in
                ' InitQuestions1.
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oDummyQGWhichWeDontCareAbout, Me.Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            'initialize other fields
            If Not Me.Q4_UnitType_OperatingPanelExteriorView Is Nothing Then Me.QV4_UnitType_OperatingPanelExteriorViewAnswer = Me.Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize other fields, groups, questions, other fields
            InitOtherFields()
            InitQuestions1()
            ' The three init calls fill separate fields, so their order does not change the
            ' result. Each returns early on a Nothing window.
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE75, other fields: BaseProductType  questions:-- "
    ''' <summary>
    ''' WNPE75 keeps the base product type as text, plus five flag pairs. No questions are read.
    ''' </summary>
    Private Class WindowInfo_WNPE75
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String
        ''' <summary>
        ''' Each NotSet flag starts True. Its CF_ partner is meaningful only once that flag is
        ''' False.
        ''' </summary>
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public CFNotSet_AcI755CMTO As Boolean = True
        Public CF_AcI755CMTO As Boolean
        Public CFNotSet_AcI755CGTO As Boolean = True
        Public CF_AcI755CGTO As Boolean
        Public CFNotSet_AcI873Cgto As Boolean = True
        Public CF_AcI873Cgto As Boolean
        Public CFNotSet_AcI773C0 As Boolean = True
        Public CF_AcI773C0 As Boolean

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Stored as text, so any comparison against it is a string comparison. It stays
            ' Nothing when the window is Nothing.
            Me.sBasePType = Me.oWindow.BaseProductType.ToString()
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize other fields
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE76, other fields: ProductType BaseProductType  questions:-- "
    ''' <summary>
    ''' WNPE76 stores the product type and base product type as text, plus four flag pairs. No
    ''' questions are read.
    ''' </summary>
    Private Class WindowInfo_WNPE76
        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        Public sBasePType As String
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public CFNotSet_AcI873Cgto As Boolean = True
        Public CF_AcI873Cgto As Boolean
        Public CFNotSet_AcI755CMTO As Boolean = True
        Public CF_AcI755CMTO As Boolean
        Public CFNotSet_AcI755CGTO As Boolean = True
        Public CF_AcI755CGTO As Boolean

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Both types are copied as text once. Later changes on the window are not
            ' reflected.
            Me.sPType = Me.oWindow.ProductType.ToString()
            Me.sBasePType = Me.oWindow.BaseProductType.ToString()
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize other fields
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE77, other fields:SeriesID BaseProductType      -- Group Glass Questions Glazing Method"
    ''' <summary>
    ''' WNPE77 stores the series ID, the base product type as text, seven flag pairs, and the
    ''' Glazing Method answer from this window's Glass group or the parent's.
    ''' </summary>
    Private Class WindowInfo_WNPE77
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public sBasePType As String
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public CFNotSet_AcI873Cgto As Boolean = True
        Public CF_AcI873Cgto As Boolean
        Public CFNotSet_AcI755CMTO As Boolean = True
        Public CF_AcI755CMTO As Boolean
        Public CFNotSet_AcI773C0 As Boolean = True
        Public CF_AcI773C0 As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public CFNotSet_AcI755CGTO As Boolean = True
        Public CF_AcI755CGTO As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.sBasePType = Me.oWindow.BaseProductType.ToString()
        End Sub

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Glass = Me.oWindow.QuestionGroups.Item("Glass")
            'initialize questions
            If Not Me.Group1_Glass Is Nothing Then
                Me.Q2_Glass_GlazingMethod = Me.Group1_Glass.Questions.Item("Glazing Method")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Glass_GlazingMethod Is Nothing Then
                    ' The parent's Glass group is searched only when this window did not
                    ' supply Glazing Method.
                    Me.oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oDummyQGWhichWeDontCareAbout, Me.Q2_Glass_GlazingMethod)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Glass_GlazingMethod Is Nothing Then Me.QV2_Glass_GlazingMethodAnswer = Me.Q2_Glass_GlazingMethod.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize other fields, groups, questions, other fields
            InitOtherFields()
            ' InitOtherFields and InitQuestions1 set different fields, so either can run
            ' first.
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE50 -- Group Screen Questions Screen Option"
    ''' <summary>
    ''' Snapshot for WNPE50 of Screen Option. The own group is tried first, the parent second,
    ''' and the answer is read once at construction.
    ''' </summary>
    Private Class WindowInfo_WNPE50
        Public oWindow As WeltaRia.AWindow
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            'initialize questions
            If Not Me.Group1_Screen Is Nothing Then
                Me.Q2_Screen_ScreenOption = Me.Group1_Screen.Questions.Item("Screen Option")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Screen_ScreenOption Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oDummyQGWhichWeDontCareAbout, Me.Q2_Screen_ScreenOption)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Screen_ScreenOption Is Nothing Then Me.QV2_Screen_ScreenOptionAnswer = Me.Q2_Screen_ScreenOption.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE54 -- Group Frame Questions Interior Frame Material"
    ''' <summary>
    ''' WNPE54 carries three flag pairs plus the Interior Frame Material answer, taken from this
    ''' window's Frame group or else the parent's.
    ''' </summary>
    Private Class WindowInfo_WNPE54
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            'initialize questions
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions.Item("Interior Frame Material")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' Searched on the parent only when the window's own group gave nothing.
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", oDummyQGWhichWeDontCareAbout, Me.Q2_Frame_InteriorFrameMaterial)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Frame_InteriorFrameMaterial Is Nothing Then Me.QV2_Frame_InteriorFrameMaterialAnswer = Me.Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE56 -- "
    ''' <summary>
    ''' WNPE56 holds three flag pairs and reads nothing from the window.
    ''' </summary>
    Private Class WindowInfo_WNPE56
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE57, other fields:   questions:-- "
    ''' <summary>
    ''' WNPE57 holds the same three flag pairs as WNPE56, declared in another order. It reads
    ''' nothing from the window.
    ''' </summary>
    Private Class WindowInfo_WNPE57
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE60 -- Group Screen Questions Screen Option"
    ''' <summary>
    ''' Snapshot for WNPE60 of Screen Option, from this window's Screen group or else the
    ''' parent's. The answer stays Nothing when neither has it.
    ''' </summary>
    Private Class WindowInfo_WNPE60
        Public oWindow As WeltaRia.AWindow
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            'initialize questions
            If Not Me.Group1_Screen Is Nothing Then
                Me.Q2_Screen_ScreenOption = Me.Group1_Screen.Questions.Item("Screen Option")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Screen_ScreenOption Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oDummyQGWhichWeDontCareAbout, Me.Q2_Screen_ScreenOption)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Screen_ScreenOption Is Nothing Then Me.QV2_Screen_ScreenOptionAnswer = Me.Q2_Screen_ScreenOption.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE34 -- "
    ''' <summary>
    ''' WNPE34 holds one flag pair and reads nothing from the window.
    ''' </summary>
    Private Class WindowInfo_WNPE34
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_ICAP28 As Boolean = True
        Public CF_ICAP28 As Boolean

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE35 -- Group Hardware Questions Peep Site"
    ''' <summary>
    ''' Snapshot for WNPE35 of the Peep Site answer, from the Hardware group on this window or
    ''' else on the parent. The field names follow the question text "Peep Site" as written.
    ''' </summary>
    Private Class WindowInfo_WNPE35
        Public oWindow As WeltaRia.AWindow
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_PeepSite As WeltaRia.Question
        Public QV2_Hardware_PeepSiteAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Hardware = Me.oWindow.QuestionGroups.Item("Hardware")
            'initialize questions
            If Not Me.Group1_Hardware Is Nothing Then
                ' The parent search below uses the same "Peep Site" text, so both lookups must
                ' change together.
                Me.Q2_Hardware_PeepSite = Me.Group1_Hardware.Questions.Item("Peep Site")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Hardware_PeepSite Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", oDummyQGWhichWeDontCareAbout, Me.Q2_Hardware_PeepSite)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Hardware_PeepSite Is Nothing Then Me.QV2_Hardware_PeepSiteAnswer = Me.Q2_Hardware_PeepSite.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE40,  other fields: ProductType -- Group Frame Questions Exterior Frame Material, Transom Frame Material"
    ''' <summary>
    ''' WNPE40 stores the product type plus the exterior and transom frame material answers.
    ''' Each question falls back to the parent's Frame group on its own.
    ''' </summary>
    Private Class WindowInfo_WNPE40
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = Nothing
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_TransomFrameMaterial As WeltaRia.Question
        Public QV3_Frame_TransomFrameMaterialAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iPType = Me.oWindow.ProductType
        End Sub

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Frame = Me.oWindow.QuestionGroups.Item("Frame")
            'initialize questions
            If Not Me.Group1_Frame Is Nothing Then
                Me.Q2_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions.Item("Exterior Frame Material")
                Me.Q3_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions.Item("Transom Frame Material")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oDummyQGWhichWeDontCareAbout, Me.Q2_Frame_ExteriorFrameMaterial)
                End If
                If Me.Q3_Frame_TransomFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oDummyQGWhichWeDontCareAbout, Me.Q3_Frame_TransomFrameMaterial)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Frame_ExteriorFrameMaterial Is Nothing Then Me.QV2_Frame_ExteriorFrameMaterialAnswer = Me.Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            ' Transom material is guarded separately, so it can be Nothing while exterior
            ' material is set.
            If Not Me.Q3_Frame_TransomFrameMaterial Is Nothing Then Me.QV3_Frame_TransomFrameMaterialAnswer = Me.Q3_Frame_TransomFrameMaterial.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize other fields, groups, questions, other fields
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE44 -- Group Screen Questions Screen Option"
    ''' <summary>
    ''' Snapshot for WNPE44 of Screen Option. The own Screen group is tried first, then the
    ''' parent, and the answer is read once.
    ''' </summary>
    Private Class WindowInfo_WNPE44
        Public oWindow As WeltaRia.AWindow
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            'initialize questions
            If Not Me.Group1_Screen Is Nothing Then
                Me.Q2_Screen_ScreenOption = Me.Group1_Screen.Questions.Item("Screen Option")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Screen_ScreenOption Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oDummyQGWhichWeDontCareAbout, Me.Q2_Screen_ScreenOption)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Screen_ScreenOption Is Nothing Then Me.QV2_Screen_ScreenOptionAnswer = Me.Q2_Screen_ScreenOption.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE45 -- Group Screen Questions Screen Option"
    ''' <summary>
    ''' Snapshot for WNPE45 of Screen Option, with the same own-group-then-parent lookup and a
    ''' single read at construction.
    ''' </summary>
    Private Class WindowInfo_WNPE45
        Public oWindow As WeltaRia.AWindow
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            'initialize questions
            If Not Me.Group1_Screen Is Nothing Then
                Me.Q2_Screen_ScreenOption = Me.Group1_Screen.Questions.Item("Screen Option")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Screen_ScreenOption Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oDummyQGWhichWeDontCareAbout, Me.Q2_Screen_ScreenOption)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Screen_ScreenOption Is Nothing Then Me.QV2_Screen_ScreenOptionAnswer = Me.Q2_Screen_ScreenOption.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "private class WindowInfo Declaration and Constructor for prods:WNPE47 -- Group Screen Questions Screen Option"
    ''' <summary>
    ''' Snapshot for WNPE47 of Screen Option. The answer stays Nothing if neither this window
    ''' nor its parent yields the question.
    ''' </summary>
    Private Class WindowInfo_WNPE47
        Public oWindow As WeltaRia.AWindow
        Public Group1_Screen As WeltaRia.QuestionGroup
        Public Q2_Screen_ScreenOption As WeltaRia.Question
        Public QV2_Screen_ScreenOptionAnswer As String

        <WeltaRia.JitInPKCachingAttribute()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            'initialize groups
            Me.Group1_Screen = Me.oWindow.QuestionGroups.Item("Screen")
            'initialize questions
            If Not Me.Group1_Screen Is Nothing Then
                Me.Q2_Screen_ScreenOption = Me.Group1_Screen.Questions.Item("Screen Option")
            End If

            'initialize questions from other groups
            'if the group that is lookedup to good effect is (thought to be) static in the driving window's parent 
            'i.e. if it won't vary by profile etc... as mortise questions might vary by profile and quantity...
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oDummyQGWhichWeDontCareAbout As WeltaRia.QuestionGroup = Nothing
                If Me.Q2_Screen_ScreenOption Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oDummyQGWhichWeDontCareAbout, Me.Q2_Screen_ScreenOption)
                End If
            End If
            'initialize other fields
            If Not Me.Q2_Screen_ScreenOption Is Nothing Then Me.QV2_Screen_ScreenOptionAnswer = Me.Q2_Screen_ScreenOption.CurrentAnswerBackendName
        End Sub

        'WindowInfo constructor
        <WeltaRia.JitInPKCachingAttribute()>
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            'initialize groups, questions, other fields
            InitQuestions1()
        End Sub
    End Class
#End Region

#End Region

End Class
