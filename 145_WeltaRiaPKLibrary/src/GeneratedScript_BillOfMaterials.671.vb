' Nested per-window snapshot classes for the bill-of-materials script. Each class wraps one
' AWindow and, on construction, copies into public fields the handles and current backend answer
' names of a few named questions, a dimension, the product type or the grille app's display name.
' Every question lookup follows the same path. The window's own QuestionGroups collection is
' searched by group name and then question name, and ParentWindow.FindQuestion is tried with the
' same names only when that leaves the question empty and a parent exists. The answer string is
' read once at the end, so each QV field holds the value at init time and stays Nothing when no
' question was found. Constructors assign oWindow before calling the Init methods, because those
' methods return early while it is Nothing.
Imports WeltaRia
Imports ZALDETIA.PKDataAccess
Imports ZALDETIA.PKU
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    #Region "WindowInfo Classes"

    Partial Private Class WindowInfo_WNPE242

		#Region "Standard Fields"


		''' <summary>
		''' Source window for every lookup in this class. While it is Nothing, both Init methods
		''' leave all other fields at their defaults.
		''' </summary>
		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		''' <summary>
		''' Copy of oWindow.ProductType taken by InitOtherFields. It keeps its default when there is
		''' no window.
		''' </summary>
		Public iPType As WeltaRia.ProductTypes

		Public CF_ICAP513 As Boolean
		Public CF_ICAP431 As Boolean
		Public CF_ICAP263 As Boolean


		''' <summary>
		''' Set only from the window's own groups. A question found through the parent does not
		''' update it, so this can stay Nothing while Q2 is set.
		''' </summary>
		Public Group1_UnitType As QuestionGroup

		Public Q2_UnitType_MastergrainFrame As Question
		''' <summary>
		''' Backend name of the answer, read once at the end of InitQuestions1. It is Nothing when
		''' neither the window nor its parent supplied the question.
		''' </summary>
		Public QV2_UnitType_MastergrainFrameAnswer As String

		#End Region

		#Region "Functions"


        ''' <summary>
        ''' Copies the product type into iPType. It has no dependency on the question fields.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType

        End Sub


        ''' <summary>
        ''' Resolves Mastergrain Frame locally first, then through the parent, and only then reads
        ''' its answer. The order matters because the answer read must come after both chances to
        ''' fill the question.
        ''' </summary>
        <JitInPKCaching>
		Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            ' Lookup by display name. The Nothing check that follows lets a window without this
            ' group fall through to the parent search instead of failing on .Questions.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Not Group1_UnitType Is Nothing Then

                Q2_UnitType_MastergrainFrame = Group1_UnitType.Questions.Item("Mastergrain Frame")

            End If

            ' The fallback needs a parent. For a top-level window, a question missing locally
            ' simply stays Nothing.
            If Not oWindow.ParentWindow Is Nothing Then
                ' Receives the group found by the parent, but it is local and discarded when this
                ' block ends.
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_UnitType_MastergrainFrame Is Nothing Then
                    ' The question field itself is passed and is checked again below, so the
                    ' parent's result lands directly in Q2. Example: with no Unit Type group here
                    ' but one on the parent, Group1 stays Nothing, Q2 comes from the parent and
                    ' QV2 is filled.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", tmpGroup, Q2_UnitType_MastergrainFrame)
                End If


            End If

            If Not Q2_UnitType_MastergrainFrame Is Nothing Then

                ' Strings are immutable, so a later change of answer on the question is not
                ' reflected here unless InitQuestions1 runs again.
                QV2_UnitType_MastergrainFrameAnswer = Q2_UnitType_MastergrainFrame.CurrentAnswerBackendName

            End If

        End Sub

		#End Region

    End Class

	''' <summary>
	''' Collects two answers from separate groups: Hardware Type under Hardware, and Unit Type under
	''' Unit Type. Each is resolved by its own Init method.
	''' </summary>
	Private Class WindowInfo_WNPE260

	    #Region "Standard Fields"


		Public oWindow As AWindow

	    #End Region

	    #Region "Stubbed Fields"


		''' <summary>
		''' Holds only the window's own Hardware group, never a parent's.
		''' </summary>
		Public Group1_Hardware As QuestionGroup

		Public Q2_Hardware_HardwareType As Question
		''' <summary>
		''' Nothing when Hardware Type was found neither locally nor on the parent.
		''' </summary>
		Public QV2_Hardware_HardwareTypeAnswer As String


		Public Group3_UnitType As QuestionGroup

		Public Q4_UnitType_UnitType As Question
		Public QV4_UnitType_UnitTypeAnswer As String

	    #End Region

	    #Region "Functions"


        ''' <summary>
        ''' First of two independent lookups. It fills only the Hardware fields.
        ''' </summary>
        <JitInPKCaching>
		Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Hardware = oWindow.QuestionGroups.Item("Hardware")

            If Not Group1_Hardware Is Nothing Then

                Q2_Hardware_HardwareType = Group1_Hardware.Questions.Item("Hardware Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Hardware_HardwareType Is Nothing Then
                    ' Runs only if the local search left the question empty. A locally found
                    ' question is never replaced by the parent's.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", tmpGroup, Q2_Hardware_HardwareType)
                End If


            End If

            If Not Q2_Hardware_HardwareType Is Nothing Then

                QV2_Hardware_HardwareTypeAnswer = Q2_Hardware_HardwareType.CurrentAnswerBackendName

            End If

        End Sub


        ''' <summary>
        ''' Independent of InitQuestions1, so a missing Hardware group does not stop the Unit Type
        ''' lookup.
        ''' </summary>
        <JitInPKCaching>
		Private Sub InitQuestions2()

            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Not Group3_UnitType Is Nothing Then

                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q4_UnitType_UnitType Is Nothing Then
                    ' Group and question are both named Unit Type, and the parent search is keyed
                    ' by that pair.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q4_UnitType_UnitType)
                End If


            End If

            If Not Q4_UnitType_UnitType Is Nothing Then

                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' The window is stored first because both Init methods bail out while oWindow is Nothing.
        ''' The two lookups share no fields, so swapping their order gives the same result.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()
			InitQuestions2()

        End Sub

	    #End Region

	End Class

    ''' <summary>
    ''' Pairs the Unit Type answer with the Call Height dimension's backend answer name.
    ''' </summary>
    Private Class WindowInfo_WNPE265

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public Group2_UnitType As QuestionGroup

		Public Q3_UnitType_UnitType As Question
		Public QV3_UnitType_UnitTypeAnswer As String


		''' <summary>
		''' Filled only through oWindow.FindDimension. Unlike the questions, there is no separate
		''' parent search for it in this class.
		''' </summary>
		Public D1_CallHeight As Dimension
		Public DV1_CallHeightAnswer As String

		#End Region

		#Region "Functions"


        ''' <summary>
        ''' Same local-then-parent resolution as the other question lookups, applied to Unit Type.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group2_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Not Group2_UnitType Is Nothing Then

                Q3_UnitType_UnitType = Group2_UnitType.Questions.Item("Unit Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q3_UnitType_UnitType Is Nothing Then
                    ' Skipped whenever the window's own Unit Type group already produced the
                    ' question.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q3_UnitType_UnitType)
                End If


            End If

            If Not Q3_UnitType_UnitType Is Nothing Then

                QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName

            End If

        End Sub


        ''' <summary>
        ''' Looks up Call Height on the window itself and copies its backend answer name when found.
        ''' </summary>
        <JitInPKCaching>
		Private Sub InitDimensions()

            If oWindow Is Nothing Then Return

            ' The result is read back from D1_CallHeight, which is passed as the target. If it
            ' stays Nothing, DV1 is left Nothing too.
            oWindow.FindDimension("Call Height", D1_CallHeight)
            If Not D1_CallHeight Is Nothing Then

                DV1_CallHeightAnswer = D1_CallHeight.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Questions are read before dimensions, but neither step reads the other's fields.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()
			InitDimensions()

        End Sub

		#End Region

	End Class

    ''' <summary>
    ''' Reads Sill Type from the Frame group. WNPE273, WNPE274 and WNPE275 declare the same fields
    ''' and run the same lookup.
    ''' </summary>
    Private Class WindowInfo_WNPE270

        #Region "Standard Fields"


        Public oWindow As AWindow

        #End Region

        #Region "Stubbed Fields"


        Public Group1_Frame As QuestionGroup

        ''' <summary>
        ''' Either the window's own Sill Type question or one found through the parent window.
        ''' </summary>
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        #End Region

        #Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            ' A window without a Frame group leaves Group1_Frame Nothing and relies on the parent
            ' search.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_SillType Is Nothing Then
                    ' Parent search by group and question name, used only when the local lookup
                    ' came up empty.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpGroup, Q2_Frame_SillType)
                End If


            End If

            If Not Q2_Frame_SillType Is Nothing Then

                ' Nothing when neither source had a Sill Type question.
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Storing the window before InitQuestions1 is required, or the lookup returns immediately.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

        #End Region

    End Class


    ''' <summary>
    ''' Same Sill Type lookup and fields as WNPE270, kept as its own type.
    ''' </summary>
    Private Class WindowInfo_WNPE273

        #Region "Standard Fields"


        Public oWindow As AWindow

        #End Region

        #Region "Stubbed Fields"


        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        #End Region

        #Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            ' Frame group from the window itself. A Nothing here is handled by the checks that
            ' follow.
            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_SillType Is Nothing Then
                    ' Fallback to the parent only when both the window and its parent are present
                    ' and the local question is missing.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpGroup, Q2_Frame_SillType)
                End If


            End If

            If Not Q2_Frame_SillType Is Nothing Then

                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Runs the single lookup as soon as the window is stored.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

        #End Region

    End Class


    ''' <summary>
    ''' Another Sill Type holder with the same local-then-parent resolution.
    ''' </summary>
    Private Class WindowInfo_WNPE274

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public Group1_Frame As QuestionGroup

		Public Q2_Frame_SillType As Question
		Public QV2_Frame_SillTypeAnswer As String

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_SillType Is Nothing Then
                    ' Same pair of names as the local lookup above, so local and parent searches
                    ' target the same question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpGroup, Q2_Frame_SillType)
                End If


            End If

            If Not Q2_Frame_SillType Is Nothing Then

                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' The window must be set first because InitQuestions1 reads it.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

		#End Region

	End Class

    ''' <summary>
    ''' Reads Interior Frame Material from the Frame group. It also carries three flag pairs that
    ''' its own methods leave at their initial values.
    ''' </summary>
    Private Class WindowInfo_WNPE277

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		''' <summary>
		''' The NotSet flag starts True, while its paired CF_ value starts at False. Nothing in this
		''' class changes either of them.
		''' </summary>
		Public CFNotSet_A11I481Cas As Boolean = True
		Public CF_A11I481Cas As Boolean
		Public CFNotSet_A11I482Cas As Boolean = True
		Public CF_A11I482Cas As Boolean
		Public CFNotSet_A11I483Cas As Boolean = True
		Public CF_A11I483Cas As Boolean


		Public Group1_Frame As QuestionGroup

		Public Q2_Frame_InteriorFrameMaterial As Question
		Public QV2_Frame_InteriorFrameMaterialAnswer As String

		#End Region

		#Region "Functions"


        ''' <summary>
        ''' Fills Group1_Frame, the question and its answer, in that order.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                ' Local hit; when it is Nothing, the parent search below gets a chance.
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions.Item("Interior Frame Material")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' Parent lookup for Interior Frame Material, skipped when the window has no
                    ' parent.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpGroup, Q2_Frame_InteriorFrameMaterial)
                End If


            End If

            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then

                ' Read after both lookups, so it reflects whichever source supplied the question.
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Constructor only stores the window and runs the single lookup.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

		#End Region

	End Class


	''' <summary>
	''' Field for field the same as WNPE277: the three flag pairs plus Interior Frame Material.
	''' </summary>
	Private Class WindowInfo_WNPE278

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		''' <summary>
		''' Starts True, with CF_A11I481Cas at False. No method here changes them.
		''' </summary>
		Public CFNotSet_A11I481Cas As Boolean = True
		Public CF_A11I481Cas As Boolean
		Public CFNotSet_A11I482Cas As Boolean = True
		Public CF_A11I482Cas As Boolean
		Public CFNotSet_A11I483Cas As Boolean = True
		Public CF_A11I483Cas As Boolean


		Public Group1_Frame As QuestionGroup

		Public Q2_Frame_InteriorFrameMaterial As Question
		Public QV2_Frame_InteriorFrameMaterialAnswer As String

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                ' Nothing here sends the lookup to the parent window, if there is one.
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions.Item("Interior Frame Material")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' Parent result is written straight into the question field. The group found
                    ' there is not kept.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", tmpGroup, Q2_Frame_InteriorFrameMaterial)
                End If


            End If

            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then

                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Assigns the window, then resolves Interior Frame Material.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

		#End Region

	End Class

    ''' <summary>
    ''' The constructor only stores the window. No lookups run, so CF_ICAP432 and its NotSet flag
    ''' keep their initial values.
    ''' </summary>
    Private Class WindowInfo_WNPE71

        #Region "Standard Fields"


        Public oWindow As AWindow

        #End Region

        #Region "Stubbed Fields"


        ''' <summary>
        ''' Initialised True, while CF_ICAP432 starts False.
        ''' </summary>
        Public CFNotSet_ICAP432 As Boolean = True
        Public CF_ICAP432 As Boolean

        #End Region

        #Region "Functions"


        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

        End Sub

        #End Region

    End Class


    ''' <summary>
    ''' Reads the product type and three questions from the Unit Type group: Operation / Venting,
    ''' Direct Set Sidelite Options and Unit Type.
    ''' </summary>
    Private Class WindowInfo_WNPE266

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		''' <summary>
		''' Assigning Nothing gives the type's default value. InitOtherFields overwrites it whenever
		''' a window is present.
		''' </summary>
		Public iPType As WeltaRia.ProductTypes = Nothing

		''' <summary>
		''' Starts True, with the paired CF_ flag at False. Neither is changed by this class's
		''' methods.
		''' </summary>
		Public CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass As Boolean = True
		Public CF_IsFullSideliteWithFixedSizeDecorativeGlass As Boolean

		''' <summary>
		''' Only the window's own group. Parent hits for any of the three questions leave it
		''' unchanged.
		''' </summary>
		Public Group1_UnitType As QuestionGroup

		Public Q2_UnitType_OperationVenting As Question
		Public QV2_UnitType_OperationVentingAnswer As String
		Public Q3_UnitType_DirectSetSideliteOptions As Question
		Public QV3_UnitType_DirectSetSideliteOptionsAnswer As String
		Public Q4_UnitType_UnitType As Question
		Public QV4_UnitType_UnitTypeAnswer As String

		#End Region

		#Region "Functions"


        ''' <summary>
        ''' Copies the window's product type. It is skipped with no window, leaving the initial
        ''' default.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Return

            iPType = oWindow.ProductType

        End Sub


        <JitInPKCaching>
		Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Not Group1_UnitType Is Nothing Then

                ' All three are taken from the same local group, and any of them can come back
                ' Nothing independently of the others.
                Q2_UnitType_OperationVenting = Group1_UnitType.Questions.Item("Operation / Venting")
                Q3_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions.Item("Direct Set Sidelite Options")
                Q4_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                ' One tmpGroup is shared by up to three parent searches, so a later call may
                ' receive it already holding the group from an earlier call.
                Dim tmpGroup As QuestionGroup = Nothing

                ' Each question falls back on its own. For example, if only Direct Set Sidelite
                ' Options is missing locally, only the second of these three searches runs.
                If Q2_UnitType_OperationVenting Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", tmpGroup, Q2_UnitType_OperationVenting)
                End If

                If Q3_UnitType_DirectSetSideliteOptions Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", tmpGroup, Q3_UnitType_DirectSetSideliteOptions)
                End If

                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q4_UnitType_UnitType)
                End If


            End If

            ' Each answer is read only for a question that was resolved. The others stay Nothing.
            If Not Q2_UnitType_OperationVenting Is Nothing Then

                QV2_UnitType_OperationVentingAnswer = Q2_UnitType_OperationVenting.CurrentAnswerBackendName

            End If

            If Not Q3_UnitType_DirectSetSideliteOptions Is Nothing Then

                QV3_UnitType_DirectSetSideliteOptionsAnswer = Q3_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName

            End If

            If Not Q4_UnitType_UnitType Is Nothing Then

                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Product type is read before the questions, but the question lookups do not use iPType.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

		#End Region

	End Class

	''' <summary>
	''' Reads Brickmould or Nail Fin from the Frame group. WNPE268 and WNPE269 repeat the same
	''' fields and lookup.
	''' </summary>
	Private Class WindowInfo_WNPE267

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public Group1_Frame As QuestionGroup

		''' <summary>
		''' Either the window's own question or the parent's. Check QV2 for Nothing before use.
		''' </summary>
		Public Q2_Frame_BrickmouldorNailFin As Question
		Public QV2_Frame_BrickmouldorNailFinAnswer As String

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                ' The Frame group may exist locally without this question, in which case the
                ' parent is still searched.
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions.Item("Brickmould or Nail Fin")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    ' Fallback by the same group and question names. The returned group goes into
                    ' tmpGroup and is dropped.
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tmpGroup, Q2_Frame_BrickmouldorNailFin)
                End If


            End If

            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then

                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Stores the window, then resolves Brickmould or Nail Fin.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

		#End Region

	End Class

	''' <summary>
	''' Same Brickmould or Nail Fin snapshot as WNPE267.
	''' </summary>
	Private Class WindowInfo_WNPE268

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public Group1_Frame As QuestionGroup

		Public Q2_Frame_BrickmouldorNailFin As Question
		Public QV2_Frame_BrickmouldorNailFinAnswer As String

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions.Item("Brickmould or Nail Fin")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    ' Reached only with a parent window and no local question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tmpGroup, Q2_Frame_BrickmouldorNailFin)
                End If


            End If

            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then

                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Lookup runs during construction, so the answer reflects the window's state at that
        ''' moment.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

		#End Region

	End Class


	''' <summary>
	''' Third copy of the Brickmould or Nail Fin snapshot.
	''' </summary>
	Private Class WindowInfo_WNPE269

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public Group1_Frame As QuestionGroup

		Public Q2_Frame_BrickmouldorNailFin As Question
		Public QV2_Frame_BrickmouldorNailFinAnswer As String

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions.Item("Brickmould or Nail Fin")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    ' Parent search fills the question field directly.
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", tmpGroup, Q2_Frame_BrickmouldorNailFin)
                End If


            End If

            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then

                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' The window must be assigned first, or the lookup exits early.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

		#End Region

	End Class

    ''' <summary>
    ''' Same Sill Type snapshot as WNPE270.
    ''' </summary>
    Private Class WindowInfo_WNPE275

        #Region "Standard Fields"


        Public oWindow As AWindow

        #End Region

        #Region "Stubbed Fields"


        Public Group1_Frame As QuestionGroup

        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        #End Region

        #Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                Q2_Frame_SillType = Group1_Frame.Questions.Item("Sill Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_SillType Is Nothing Then
                    ' Used only when the Frame group or its Sill Type question is absent locally.
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", tmpGroup, Q2_Frame_SillType)
                End If


            End If

            If Not Q2_Frame_SillType Is Nothing Then

                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Runs the single Sill Type lookup at construction.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

        #End Region

    End Class

    ''' <summary>
    ''' Takes only the display name of the window's grille app. No questions are looked up.
    ''' </summary>
    Private Class WindowInfo_WNPE241

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		''' <summary>
		''' Stays Nothing when there is no window or the window has no grille app.
		''' </summary>
		Public sGA As String

		#End Region

		#Region "Functions"


        ''' <summary>
        ''' Reads Grilleapp once into a local so that the null check and the DisplayName read use
        ''' the same object.
        ''' </summary>
        <JitInPKCaching>
        Private Sub InitOtherFields()

            If oWindow Is Nothing Then Return

            Dim g As AGrilleApp = oWindow.Grilleapp

            ' Parses as (g Is Nothing) = False, so it is true only when a grille app exists.
            If g Is Nothing = False Then

                sGA = g.DisplayName

            End If

        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitOtherFields()

        End Sub

		#End Region

	End Class

	''' <summary>
	''' The constructor only stores the window. CF_ICAP498 stays False and its NotSet flag stays
	''' True.
	''' </summary>
	Private Class WindowInfo_WNPE252

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public CFNotSet_ICAP498 As Boolean = True
		Public CF_ICAP498 As Boolean

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

        End Sub

		#End Region

	End Class

	''' <summary>
	''' Constructor-only holder. CF_ICAP499 starts False and CFNotSet_ICAP499 starts True.
	''' </summary>
	Private Class WindowInfo_WNPE253

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public CFNotSet_ICAP499 As Boolean = True
		Public CF_ICAP499 As Boolean

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

        End Sub

		#End Region

	End Class


	''' <summary>
	''' Constructor-only holder for the ICAP500 flag pair, which keeps its initial values.
	''' </summary>
	Private Class WindowInfo_WNPE254

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public CFNotSet_ICAP500 As Boolean = True
		Public CF_ICAP500 As Boolean

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

        End Sub

		#End Region

	End Class

	''' <summary>
	''' Constructor-only holder. The AcI907Cmto pair starts as NotSet True and CF False.
	''' </summary>
	Private Class WindowInfo_WNPE272

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public CFNotSet_AcI907Cmto As Boolean = True
		Public CF_AcI907Cmto As Boolean

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

        End Sub

		#End Region

	End Class

    ''' <summary>
    ''' Reads Mastergrain Frame from the Unit Type group, alongside two flag pairs that keep their
    ''' initial values.
    ''' </summary>
    Private Class WindowInfo_WNPE251

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		''' <summary>
		''' Each NotSet flag starts True, and its CF_ partner starts False.
		''' </summary>
		Public CFNotSet_ICAP516 As Boolean = True
		Public CF_ICAP516 As Boolean
		Public CFNotSet_ICAP263 As Boolean = True
		Public CF_ICAP263 As Boolean


		Public Group1_UnitType As QuestionGroup

		Public Q2_UnitType_MastergrainFrame As Question
		Public QV2_UnitType_MastergrainFrameAnswer As String

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Not Group1_UnitType Is Nothing Then

                ' A local miss, including a missing Unit Type group, leads to the parent search.
                Q2_UnitType_MastergrainFrame = Group1_UnitType.Questions.Item("Mastergrain Frame")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_UnitType_MastergrainFrame Is Nothing Then
                    ' Parent lookup keyed by Unit Type and Mastergrain Frame. Its group result is
                    ' not stored.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", tmpGroup, Q2_UnitType_MastergrainFrame)
                End If


            End If

            If Not Q2_UnitType_MastergrainFrame Is Nothing Then

                QV2_UnitType_MastergrainFrameAnswer = Q2_UnitType_MastergrainFrame.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Stores the window, then resolves Mastergrain Frame.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

		#End Region

	End Class

    Partial Private Class WindowInfo_WNPE329

		#Region "Standard Fields"


		#End Region

		#Region "Stubbed Fields"


		''' <summary>
		''' Both NotSet flags start True.
		''' </summary>
		Public CFNotSet_AcI621Cf As Boolean = True
		Public CFNotSet_AcI621Csa As Boolean = True


		#End Region

		#Region "Functions"

        ''' <summary>
        ''' Fills the Unit Type group, question and answer fields declared on this partial class,
        ''' using the same local-then-parent order.
        ''' </summary>
        <JitInPKCaching>
		Private Sub InitQuestions2()

            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Not Group3_UnitType Is Nothing Then

                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q4_UnitType_UnitType Is Nothing Then
                    ' Searched on the parent only when the window's own Unit Type group did not
                    ' yield the question.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", tmpGroup, Q4_UnitType_UnitType)
                End If


            End If

            If Not Q4_UnitType_UnitType Is Nothing Then

                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' InitQuestions1 runs before InitQuestions2. Both depend on oWindow having been assigned
        ''' just before.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()
			InitQuestions2()

        End Sub
		#End Region

	End Class

    ''' <summary>
    ''' Reads Exterior Frame Material from the Frame group.
    ''' </summary>
    Private Class WindowInfo_WNPE333

		#Region "Standard Fields"


		Public oWindow As AWindow

		#End Region

		#Region "Stubbed Fields"


		Public Group1_Frame As QuestionGroup

		Public Q2_Frame_ExteriorFrameMaterial As Question
		''' <summary>
		''' Nothing when neither the window nor its parent had the question.
		''' </summary>
		Public QV2_Frame_ExteriorFrameMaterialAnswer As String

		#End Region

		#Region "Functions"


        <JitInPKCaching>
        Private Sub InitQuestions1()

            If oWindow Is Nothing Then Return

            Group1_Frame = oWindow.QuestionGroups.Item("Frame")

            If Not Group1_Frame Is Nothing Then

                ' A local hit here means the parent search below is skipped.
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions.Item("Exterior Frame Material")

            End If

            If Not oWindow.ParentWindow Is Nothing Then
                Dim tmpGroup As QuestionGroup = Nothing

                If Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    ' Fallback with the same names. The parent's group goes into tmpGroup and is
                    ' discarded.
                    oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", tmpGroup, Q2_Frame_ExteriorFrameMaterial)
                End If


            End If

            If Not Q2_Frame_ExteriorFrameMaterial Is Nothing Then

                QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName

            End If

        End Sub

        ''' <summary>
        ''' Assigns the window, then runs the single lookup.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

		#End Region

	End Class

	#End Region

End Class
