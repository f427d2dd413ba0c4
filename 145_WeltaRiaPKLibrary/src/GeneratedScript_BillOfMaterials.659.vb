' Nested holder classes each take one AWindow and copy selected window properties and question
' answers into public fields during construction. Each constructor stores the window first and
' then calls InitOtherFields, for series ID or product type, and InitQuestions methods where the
' class has them. Each InitQuestions method looks up a named question group and question on the
' window, and asks the parent window's FindQuestion only when the local lookup came back Nothing.
' It then reads the answer's backend name, or a float value for the free numeric question. The
' classes share no state, and every field is a snapshot taken at construction, so a holder keeps
' the answers as they were when it was built.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports WeltaRia.PKSysTables

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Code generated WindowInfo classes"


    ''' <summary>
    ''' Holds the series ID and the Frame group's Luma Extension Material answer for one window.
    ''' </summary>
    Private Class WindowInfo_WNPE549

        ''' <summary>
        ''' Source window for every other field; the constructor sets it before any Init method
        ''' runs, and each Init method returns early when it is Nothing.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from oWindow.SeriesID; stays 0 when no window was given.
        ''' </summary>
        Public iSeriesID As Integer


        Public Group1_Frame As QuestionGroup
        ''' <summary>
        ''' The question and the backend name of its current answer; both stay Nothing when the
        ''' question is found neither on the window nor on its parent.
        ''' </summary>
        Public Q2_Frame_LumaExtensionMaterial As Question : Public QV2_Frame_LumaExtensionMaterialAnswer As String


        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            ' Guard so that constructing with Nothing leaves every field at its default instead of
            ' failing on the SeriesID read.
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A group that is absent here leaves the local question lookup unrun, so the parent
            ' fallback below still gets a chance to supply the question.
            Group1_Frame = CType(oWindow.QuestionGroups("Frame"), QuestionGroup)
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_LumaExtensionMaterial = CType(Group1_Frame.Questions("Luma Extension Material"), Question)
            End If
            ' The fallback runs only when a parent exists, and only for a question still
            ' unresolved after the local lookup; a question found locally is never replaced by the
            ' parent's.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Scratch variable for the group the parent lookup reports; it is discarded, so
                ' Group1_Frame only ever holds this window's own group or Nothing.
                Dim oQG As QuestionGroup = Nothing
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", oQG, Q2_Frame_LumaExtensionMaterial)
                End If
            End If
            ' The answer is read once here, so later changes to the question's answer are not seen
            ' by this instance unless a new one is built.
            If Not Q2_Frame_LumaExtensionMaterial Is Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' Must be assigned before the Init calls, because both of them read oWindow and would
            ' otherwise take their early return.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Holds the Unit Type group's Operating Panel (Exterior View) answer and the Hardware group's
    ''' Lock Type answer, with no series or product fields.
    ''' </summary>
    Private Class WindowInfo_WNPE576

        ''' <summary>
        ''' Read by both InitQuestions methods; Nothing makes both of them return without setting
        ''' anything.
        ''' </summary>
        Public oWindow As AWindow


        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Backend name of the operating panel answer, or Nothing if the question was not found
        ''' locally or through the parent.
        ''' </summary>
        Public Q2_UnitType_OperatingPanelExteriorView As Question : Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group3_Hardware As QuestionGroup
        ''' <summary>
        ''' Backend name of the lock type answer, resolved independently of the operating panel
        ''' question.
        ''' </summary>
        Public Q4_Hardware_LockType As Question : Public QV4_Hardware_LockTypeAnswer As String


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Same lookup order as the other holders: local group, then local question, then
            ' parent fallback for whatever is still missing.
            Group1_UnitType = CType(oWindow.QuestionGroups("Unit Type"), QuestionGroup)
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = CType(Group1_UnitType.Questions("Operating Panel (Exterior View)"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQG, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Looked up separately from the Unit Type group, so a missing Hardware group affects
            ' only the lock type fields.
            Group3_Hardware = CType(oWindow.QuestionGroups("Hardware"), QuestionGroup)
            If Not Group3_Hardware Is Nothing Then
                Q4_Hardware_LockType = CType(Group3_Hardware.Questions("Lock Type"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQG, Q4_Hardware_LockType)
                End If
            End If
            If Not Q4_Hardware_LockType Is Nothing Then
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The two Init methods touch disjoint fields, so their order does not change the
            ' result.
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Holds the series ID and four Frame questions, three read as backend names and one read as a
    ''' float.
    ''' </summary>
    Private Class WindowInfo_WNPE577

        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Flag pair initialized here to True and False; the code in this class does not read or
        ''' change either one.
        ''' </summary>
        Public CFNotSet_AcI842Cp As Boolean = True : Public CF_AcI842Cp As Boolean


        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question : Public QV2_Frame_LumaExtensionMaterialAnswer As String
        Public Q3_Frame_JambWidth As Question : Public QV3_Frame_JambWidthAnswer As String
        Public Q4_Frame_OtherJambExtensionWidth As Question : Public QV4_Frame_OtherJambExtensionWidthAnswer As String
        ''' <summary>
        ''' -1 marks "not read": it stays -1 unless the Custom Jamb Overall Width question is found,
        ''' and then takes that question's float value.
        ''' </summary>
        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As Question : Public QV5_Frame_CustomJambOverallWidthFloatValue As Single = -1


        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' One group lookup feeds all four questions, so a missing Frame group on this window
            ' sends every one of them to the parent fallback.
            Group1_Frame = CType(oWindow.QuestionGroups("Frame"), QuestionGroup)
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_LumaExtensionMaterial = CType(Group1_Frame.Questions("Luma Extension Material"), Question)
                Q3_Frame_JambWidth = CType(Group1_Frame.Questions("Jamb Width"), Question)
                Q4_Frame_OtherJambExtensionWidth = CType(Group1_Frame.Questions("Other Jamb Extension Width"), Question)
                Q5_Frame_CustomJambOverallWidthFreeNumeric = CType(Group1_Frame.Questions("Custom Jamb Overall Width"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' Shared by all four parent lookups; each call may overwrite it and none of the
                ' results is kept.
                Dim oQG As QuestionGroup = Nothing
                ' Each question falls back on its own; for example, if the local Frame group has
                ' Jamb Width but not Other Jamb Extension Width, only the latter is requested from
                ' the parent.
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", oQG, Q2_Frame_LumaExtensionMaterial)
                End If
                If Q3_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQG, Q3_Frame_JambWidth)
                End If
                If Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oQG, Q4_Frame_OtherJambExtensionWidth)
                End If
                If Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oQG, Q5_Frame_CustomJambOverallWidthFreeNumeric)
                End If
            End If
            If Not Q2_Frame_LumaExtensionMaterial Is Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_JambWidth Is Nothing Then
                QV3_Frame_JambWidthAnswer = Q3_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Not Q4_Frame_OtherJambExtensionWidth Is Nothing Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing Then
                ' Unlike the other three, this one stores CurrentFloatValue rather than
                ' CurrentAnswerBackendName; if the question is missing, the -1 initializer stands.
                QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' Series ID and questions are set by separate methods that each check oWindow, so
            ' either can be changed without affecting the other.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Holds the series ID and the Luma Extension Material answer, like WindowInfo_WNPE549, plus a
    ''' flag pair.
    ''' </summary>
    Private Class WindowInfo_WNPE578

        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Flag pair initialized here to True and False; nothing in this class reads or changes
        ''' them.
        ''' </summary>
        Public CFNotSet_AcI1062Cregular As Boolean = True : Public CF_AcI1062Cregular As Boolean


        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question : Public QV2_Frame_LumaExtensionMaterialAnswer As String


        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            ' Stays 0 when the window is Nothing, since the guard above returns first.
            iSeriesID = oWindow.SeriesID
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Group and question are looked up by their display names, so the text must match the
            ' names used in the window's question groups.
            Group1_Frame = CType(oWindow.QuestionGroups("Frame"), QuestionGroup)
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_LumaExtensionMaterial = CType(Group1_Frame.Questions("Luma Extension Material"), Question)
            End If
            ' The parent is consulted only when the local lookup left the question Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", oQG, Q2_Frame_LumaExtensionMaterial)
                End If
            End If
            ' Without a question, the answer field stays Nothing rather than becoming an empty
            ' string.
            If Not Q2_Frame_LumaExtensionMaterial Is Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before either Init method runs.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNPE578: series ID, Luma Extension Material answer and
    ''' an unused flag pair.
    ''' </summary>
    Private Class WindowInfo_WNPE579

        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Initialized to True and False; not read or changed in this class.
        ''' </summary>
        Public CFNotSet_AcI1062Cregular As Boolean = True : Public CF_AcI1062Cregular As Boolean


        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_LumaExtensionMaterial As Question : Public QV2_Frame_LumaExtensionMaterialAnswer As String


        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A missing Frame group skips the local question lookup and leaves resolution to the
            ' parent window.
            Group1_Frame = CType(oWindow.QuestionGroups("Frame"), QuestionGroup)
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_LumaExtensionMaterial = CType(Group1_Frame.Questions("Luma Extension Material"), Question)
            End If
            ' No parent means no fallback, and a question not found locally stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", oQG, Q2_Frame_LumaExtensionMaterial)
                End If
            End If
            ' Answer captured once, at construction.
            If Not Q2_Frame_LumaExtensionMaterial Is Nothing Then
                QV2_Frame_LumaExtensionMaterialAnswer = Q2_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' Store the window, then read series ID, then the question; each step guards against a
            ' Nothing window on its own.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Holds the series ID and the Frame group's Complete Door answer.
    ''' </summary>
    Private Class WindowInfo_WNPE530

        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window; 0 when no window was given.
        ''' </summary>
        Public iSeriesID As Integer


        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_CompleteDoor As Question : Public QV2_Frame_CompleteDoorAnswer As String


        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Local lookup first; the parent is consulted only for a question that is still
            ' unresolved.
            Group1_Frame = CType(oWindow.QuestionGroups("Frame"), QuestionGroup)
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_CompleteDoor = CType(Group1_Frame.Questions("Complete Door"), Question)
            End If
            ' The parent's FindQuestion receives the same group and question names as the local
            ' lookup.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oQG, Q2_Frame_CompleteDoor)
                End If
            End If
            ' Backend name of the current answer, or Nothing when the question was not found.
            If Not Q2_Frame_CompleteDoor Is Nothing Then
                QV2_Frame_CompleteDoorAnswer = Q2_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' Order matters only in that oWindow must be set before the Init calls.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Holds two Unit Type answers, slab material and fiberglass door manufacturer, and the Frame
    ''' group's Exterior Frame Material answer.
    ''' </summary>
    Private Class WindowInfo_WNPE569

        Public oWindow As AWindow


        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Backend name of the slab material answer; Nothing if unresolved.
        ''' </summary>
        Public Q2_UnitType_SlabMaterial As Question : Public QV2_UnitType_SlabMaterialAnswer As String
        ''' <summary>
        ''' Resolved independently of slab material, so either can come from the parent while the
        ''' other comes from this window.
        ''' </summary>
        Public Q3_UnitType_FiberglassDoorManufacturer As Question : Public QV3_UnitType_FiberglassDoorManufacturerAnswer As String
        Public Group4_Frame As QuestionGroup
        Public Q5_Frame_ExteriorFrameMaterial As Question : Public QV5_Frame_ExteriorFrameMaterialAnswer As String


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Both Unit Type questions come from this one group lookup; if it is Nothing, both go
            ' to the parent fallback.
            Group1_UnitType = CType(oWindow.QuestionGroups("Unit Type"), QuestionGroup)
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SlabMaterial = CType(Group1_UnitType.Questions("Slab Material"), Question)
                Q3_UnitType_FiberglassDoorManufacturer = CType(Group1_UnitType.Questions("Fiberglass Door Manufacturer"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                ' Reused by both FindQuestion calls; the group each call reports is not kept.
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_SlabMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Slab Material", oQG, Q2_UnitType_SlabMaterial)
                End If
                If Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Fiberglass Door Manufacturer", oQG, Q3_UnitType_FiberglassDoorManufacturer)
                End If
            End If
            If Not Q2_UnitType_SlabMaterial Is Nothing Then
                QV2_UnitType_SlabMaterialAnswer = Q2_UnitType_SlabMaterial.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_FiberglassDoorManufacturer Is Nothing Then
                QV3_UnitType_FiberglassDoorManufacturerAnswer = Q3_UnitType_FiberglassDoorManufacturer.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Separate from the Unit Type lookup, so a missing Frame group does not affect the
            ' Unit Type fields.
            Group4_Frame = CType(oWindow.QuestionGroups("Frame"), QuestionGroup)
            If Not Group4_Frame Is Nothing Then
                Q5_Frame_ExteriorFrameMaterial = CType(Group4_Frame.Questions("Exterior Frame Material"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q5_Frame_ExteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oQG, Q5_Frame_ExteriorFrameMaterial)
                End If
            End If
            If Not Q5_Frame_ExteriorFrameMaterial Is Nothing Then
                QV5_Frame_ExteriorFrameMaterialAnswer = Q5_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The Unit Type and Frame lookups write different fields, so they may run in either
            ' order.
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Holds the window's product type, its base product type as text, and the Commodity Door
    ''' answer.
    ''' </summary>
    Private Class WindowInfo_WNPE570

        Public oWindow As AWindow
        ''' <summary>
        ''' Starts as the ProductTypes value for 0 and keeps it when no window was given.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)
        ''' <summary>
        ''' Text form of the base product type; stays Nothing when no window was given.
        ''' </summary>
        Public sBasePType As String


        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_CommodityDoor As Question : Public QV2_UnitType_CommodityDoorAnswer As String


        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iPType = oWindow.ProductType
            ' Stored through ToString, so any comparison against this field is a string
            ' comparison, not an enum comparison.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' Looks in the window's Unit Type group first, then the parent, just as the other
            ' holders do.
            Group1_UnitType = CType(oWindow.QuestionGroups("Unit Type"), QuestionGroup)
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_CommodityDoor = CType(Group1_UnitType.Questions("Commodity Door"), Question)
            End If
            ' The fallback applies only when a parent exists and the local lookup found nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_CommodityDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", oQG, Q2_UnitType_CommodityDoor)
                End If
            End If
            ' Answer snapshot; Nothing if the question was not resolved.
            If Not Q2_UnitType_CommodityDoor Is Nothing Then
                QV2_UnitType_CommodityDoorAnswer = Q2_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Product type fields are filled before the question, though neither depends on the
            ' other.
            InitOtherFields()
            InitQuestions1()
        End Sub


    End Class
    ''' <summary>
    ''' Holds only the series ID and base product type; it reads no questions.
    ''' </summary>
    Private Class WindowInfo_WNPE571

        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts as the ProductTypes value for 0, which it keeps when no window was given.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)


        <JitInPKCaching()> _
         Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If
            iSeriesID = oWindow.SeriesID
            ' Kept as the enum value here, unlike the string form stored by WindowInfo_WNPE570.
            iBasePType = oWindow.BaseProductType
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' The constructor only stores the window and copies the two properties.
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub


    End Class
    ''' <summary>
    ''' Holds the Hardware Lock Type and Unit Type Operating Panel (Exterior View) answers, with
    ''' Hardware read first.
    ''' </summary>
    Private Class WindowInfo_WNPE572

        Public oWindow As AWindow


        Public Group1_Hardware As QuestionGroup
        ''' <summary>
        ''' Backend name of the lock type answer, or Nothing when not found on the window or its
        ''' parent.
        ''' </summary>
        Public Q2_Hardware_LockType As Question : Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As QuestionGroup
        ''' <summary>
        ''' Backend name of the operating panel answer, resolved independently of the lock type.
        ''' </summary>
        Public Q4_UnitType_OperatingPanelExteriorView As Question : Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' A missing Hardware group leaves the lock type to the parent fallback below.
            Group1_Hardware = CType(oWindow.QuestionGroups("Hardware"), QuestionGroup)
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = CType(Group1_Hardware.Questions("Lock Type"), Question)
            End If
            ' Only an unresolved question is requested from the parent.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQG, Q2_Hardware_LockType)
                End If
            End If
            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Separate group lookup; its result does not depend on the Hardware lookup above.
            Group3_UnitType = CType(oWindow.QuestionGroups("Unit Type"), QuestionGroup)
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = CType(Group3_UnitType.Questions("Operating Panel (Exterior View)"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQG, Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Not Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' The two Init methods write disjoint fields, so swapping them would give the same
            ' result.
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Same fields and lookups as WindowInfo_WNPE572, with Hardware read before Unit Type.
    ''' </summary>
    Private Class WindowInfo_WNPE573

        Public oWindow As AWindow


        Public Group1_Hardware As QuestionGroup
        ''' <summary>
        ''' Lock type question and answer; both Nothing when unresolved.
        ''' </summary>
        Public Q2_Hardware_LockType As Question : Public QV2_Hardware_LockTypeAnswer As String
        Public Group3_UnitType As QuestionGroup
        ''' <summary>
        ''' Operating panel question and answer; both Nothing when unresolved.
        ''' </summary>
        Public Q4_UnitType_OperatingPanelExteriorView As Question : Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The local group lookup comes first; the parent is asked only if the question is
            ' still missing.
            Group1_Hardware = CType(oWindow.QuestionGroups("Hardware"), QuestionGroup)
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_LockType = CType(Group1_Hardware.Questions("Lock Type"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQG, Q2_Hardware_LockType)
                End If
            End If
            If Not Q2_Hardware_LockType Is Nothing Then
                QV2_Hardware_LockTypeAnswer = Q2_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Each Init method has its own oWindow guard, so each can be called on its own.
            Group3_UnitType = CType(oWindow.QuestionGroups("Unit Type"), QuestionGroup)
            If Not Group3_UnitType Is Nothing Then
                Q4_UnitType_OperatingPanelExteriorView = CType(Group3_UnitType.Questions("Operating Panel (Exterior View)"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQG, Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Not Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV4_UnitType_OperatingPanelExteriorViewAnswer = Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' The window must be stored before the Init calls, which read it.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Same fields as WindowInfo_WNPE576: Unit Type Operating Panel (Exterior View) first, then
    ''' Hardware Lock Type.
    ''' </summary>
    Private Class WindowInfo_WNPE574

        Public oWindow As AWindow


        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Backend name of the operating panel answer, or Nothing.
        ''' </summary>
        Public Q2_UnitType_OperatingPanelExteriorView As Question : Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group3_Hardware As QuestionGroup
        ''' <summary>
        ''' Backend name of the lock type answer, or Nothing.
        ''' </summary>
        Public Q4_Hardware_LockType As Question : Public QV4_Hardware_LockTypeAnswer As String


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            Group1_UnitType = CType(oWindow.QuestionGroups("Unit Type"), QuestionGroup)
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = CType(Group1_UnitType.Questions("Operating Panel (Exterior View)"), Question)
            End If
            ' The parent's FindQuestion is used only when a parent exists and the local lookup
            ' left the question Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQG, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If
            ' Independent of the Unit Type lookup, so a missing Hardware group affects only the
            ' lock type fields.
            Group3_Hardware = CType(oWindow.QuestionGroups("Hardware"), QuestionGroup)
            If Not Group3_Hardware Is Nothing Then
                Q4_Hardware_LockType = CType(Group3_Hardware.Questions("Lock Type"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q4_Hardware_LockType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQG, Q4_Hardware_LockType)
                End If
            End If
            If Not Q4_Hardware_LockType Is Nothing Then
                QV4_Hardware_LockTypeAnswer = Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' Both Init methods depend only on oWindow, which is set first.
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub


    End Class
    ''' <summary>
    ''' Holds only the Unit Type group's Operating Panel (Exterior View) answer.
    ''' </summary>
    Private Class WindowInfo_WNPE560

        Public oWindow As AWindow


        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Question and backend name of its answer; both stay Nothing when the question is found
        ''' neither locally nor on the parent.
        ''' </summary>
        Public Q2_UnitType_OperatingPanelExteriorView As Question : Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String


        <JitInPKCaching()> _
         Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If
            ' The group is looked up by display name on this window before any parent fallback.
            Group1_UnitType = CType(oWindow.QuestionGroups("Unit Type"), QuestionGroup)
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperatingPanelExteriorView = CType(Group1_UnitType.Questions("Operating Panel (Exterior View)"), Question)
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQG As QuestionGroup = Nothing
                If Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQG, Q2_UnitType_OperatingPanelExteriorView)
                End If
            End If
            ' Snapshot of the answer at construction time.
            If Not Q2_UnitType_OperatingPanelExteriorView Is Nothing Then
                QV2_UnitType_OperatingPanelExteriorViewAnswer = Q2_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCaching()> _
         Public Sub New(ByVal oWindow As AWindow)
            ' Stores the window, then resolves the one question.
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub


    End Class
    Partial Private Class WindowInfo_WNPE561

        ''' <summary>
        ''' Source window for the fields below; in this declaration nothing assigns it.
        ''' </summary>
        Public oWindow As AWindow


        Public Group1_UnitType As QuestionGroup
        ''' <summary>
        ''' Same Unit Type Operating Panel (Exterior View) pair as in WindowInfo_WNPE560; nothing in
        ''' this declaration fills it.
        ''' </summary>
        Public Q2_UnitType_OperatingPanelExteriorView As Question : Public QV2_UnitType_OperatingPanelExteriorViewAnswer As String


    End Class


#End Region

End Class
