' Builds per-window snapshots of configurator answers for the bill-of-materials script. Each
' nested WindowInfo class takes a WeltaRia.AWindow, stores it, and its constructor runs Init
' methods that copy the product type, series ID, a dimension value or question answers into public
' fields. Questions are first looked up by group name and question name on the window itself. Any
' question still missing is then sought through ParentWindow.FindQuestion using the same names.
' Answers are read once, at construction, so later edits to the window are not seen until a new
' instance is built; when a window, group or question is not found, the matching fields keep their
' declared defaults.
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV260

        ''' <summary>
        ''' Starts at 0 and keeps that value unless it is assigned from the window, for example when
        ''' the window is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0

        ''' <summary>
        ''' Has the same 0 default as iPType but is a separate field, so setting one does not change
        ''' the other.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = 0

		''' <summary>
		''' Six flags, one for each of the suffixes 1l, 1r, 2r, 2l, 3l and 3r. All start True, and
		''' no method in this file changes them.
		''' </summary>
		Public CFNotSet_A11I546C1l As Boolean = True

		Public CFNotSet_A11I546C1r As Boolean = True

		Public CFNotSet_A11I546C2r As Boolean = True

		Public CFNotSet_A11I546C2l As Boolean = True

		Public CFNotSet_A11I546C3l As Boolean = True

		Public CFNotSet_A11I546C3r As Boolean = True

        ''' <summary>
        ''' Keeps -1 when InitDimensions exits early or finds no Call Width dimension; otherwise it
        ''' takes the dimension's Value. A real width of -1 would read the same, so this field alone
        ''' cannot tell the two cases apart.
        ''' </summary>
        Public DV1_CallWidthValue As Single = -1

		''' <summary>
		''' Resolves the three Unit Type questions in two passes: first from this window's own
		''' group, then through the parent window for any that are still Nothing. Only after both
		''' passes does it copy the answers.
		''' </summary>
		<WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
			' Every Init method starts with this guard, so a window of Nothing means no lookups
			' happen and all fields keep their defaults.
			If (oWindow Is Nothing) Then
				Exit Sub
			End If

            ' The group is taken only from this window and is never filled from the parent.
            ' Group2_UnitType can therefore be Nothing while its questions are still found through
            ' the parent below.
            Group2_UnitType = oWindow.QuestionGroups("Unit Type")

			If Not (Group2_UnitType Is Nothing) Then
                Q3_UnitType_OperatingPanelExteriorView = Group2_UnitType.Questions("Operating Panel (Exterior View)")
                ' The key has two spaces before the parenthesis. The same text is used again in
                ' the parent fallback, so both copies must stay identical.
                Q4_UnitType_ShowAdditionalOptionsInternalOnly = Group2_UnitType.Questions("Show Additional Options  (Internal Only)")
                Q5_UnitType_UnitType = Group2_UnitType.Questions("Unit Type")
            End If

			' Fallback pass, for example: if the local group holds Unit Type but not Operating
			' Panel (Exterior View), Q5 is already set and skipped, and only Q3 (plus Q4 if it is
			' also missing) is searched for in the parent.
			If Not (oWindow.ParentWindow Is Nothing) Then
				Dim oQG As WeltaRia.QuestionGroup

				' One group variable is cleared once and passed to each FindQuestion call in this
				' block; nothing reads it afterwards.
				oQG = Nothing

                If (Q3_UnitType_OperatingPanelExteriorView Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oQG, Q3_UnitType_OperatingPanelExteriorView)
                End If

                If (Q4_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Show Additional Options  (Internal Only)", oQG, Q4_UnitType_ShowAdditionalOptionsInternalOnly)
                End If

                If (Q5_UnitType_UnitType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQG, Q5_UnitType_UnitType)
                End If
            End If

            ' Answers are read only after both lookup passes, so a question found through the
            ' parent still has its answer copied. A question found nowhere leaves its answer
            ' string at Nothing.
            If Not (Q3_UnitType_OperatingPanelExteriorView Is Nothing) Then
                ' Stores the backend name, not the display text, as it is at this moment. Later
                ' answer changes on the window are not reflected in this field.
                QV3_UnitType_OperatingPanelExteriorViewAnswer = Q3_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If

            If Not (Q4_UnitType_ShowAdditionalOptionsInternalOnly Is Nothing) Then
                QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = Q4_UnitType_ShowAdditionalOptionsInternalOnly.CurrentAnswerBackendName
            End If

            If Not (Q5_UnitType_UnitType Is Nothing) Then
                QV5_UnitType_UnitTypeAnswer = Q5_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

		''' <summary>
		''' Uses the same two-pass lookup as InitQuestions1, applied to the single DMA Screen
		''' Vintage question in the Screen group.
		''' </summary>
		<WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
			If (oWindow Is Nothing) Then
				Exit Sub
			End If

            ' As with Unit Type, only the local Screen group is stored. A question found through
            ' the parent does not set Group6_Screen.
            Group6_Screen = oWindow.QuestionGroups("Screen")

			If Not (Group6_Screen Is Nothing) Then
                Q7_Screen_DMAScreenVintage = Group6_Screen.Questions("DMA Screen Vintage")
            End If

			If Not (oWindow.ParentWindow Is Nothing) Then
				Dim oQG As WeltaRia.QuestionGroup

				oQG = Nothing

                If (Q7_Screen_DMAScreenVintage Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "DMA Screen Vintage", oQG, Q7_Screen_DMAScreenVintage)
                End If
            End If

            If Not (Q7_Screen_DMAScreenVintage Is Nothing) Then
                QV7_Screen_DMAScreenVintageAnswer = Q7_Screen_DMAScreenVintage.CurrentAnswerBackendName
            End If
        End Sub

		''' <summary>
		''' Reads the Call Width dimension from this window. Unlike the question lookups, this
		''' method makes no ParentWindow call of its own.
		''' </summary>
		<WeltaRia.JitInPKCaching()> Private Sub InitDimensions()
			If (oWindow Is Nothing) Then
				Exit Sub
			End If

            oWindow.FindDimension("Call Width", D1_CallWidthFree)

            ' Only a non-Nothing result updates the value. Otherwise the -1 default stays, which
            ' marks a missing dimension.
            If Not (D1_CallWidthFree Is Nothing) Then
                DV1_CallWidthValue = D1_CallWidthFree.Value
            End If
        End Sub

		''' <summary>
		''' Stores the window before any Init runs, because each Init reads Me.oWindow and returns
		''' at once when it is Nothing. Passing Nothing gives an instance whose fields are all at
		''' their defaults.
		''' </summary>
		<WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			MyBase.New()
			Me.oWindow = oWindow

			' Runs the other fields first, then the two question groups, then the dimension. Each
			' step guards on oWindow on its own, so one step finding nothing does not stop the
			' later steps.
			InitOtherFields()
			InitQuestions1()
			InitQuestions2()
			InitDimensions()
        End Sub
    End Class

	''' <summary>
	''' Holds the Swing Orientation and Operation / Venting answers from Unit Type and the Hardware
	''' Type answer from Hardware. Each is found locally first and then through the parent window.
	''' </summary>
	Private Class WindowInfo_WNAIV670
		''' <summary>
		''' The window every lookup runs against. It is set in the constructor before the Init
		''' methods read it.
		''' </summary>
		Public oWindow As WeltaRia.AWindow

		Public Group1_UnitType As WeltaRia.QuestionGroup

		Public Q2_UnitType_SwingOrientation As WeltaRia.Question

		''' <summary>
		''' Holds the backend answer name, or Nothing when the question was found neither in this
		''' window nor through its parent.
		''' </summary>
		Public QV2_UnitType_SwingOrientationAnswer As String

		Public Q5_UnitType_OperationVenting As WeltaRia.Question

		Public QV5_UnitType_OperationVentingAnswer As String

		Public Group3_Hardware As WeltaRia.QuestionGroup

		Public Q4_Hardware_HardwareType As WeltaRia.Question

		Public QV4_Hardware_HardwareTypeAnswer As String

		<WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
			If (oWindow Is Nothing) Then
				Exit Sub
			End If

            ' If this window has no Unit Type group, both questions go straight to the parent
            ' fallback below.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

			If Not (Group1_UnitType Is Nothing) Then
				Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")

                Q5_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
            End If

			' The fallback is skipped entirely for a top-level window. In that case, questions
			' missing locally stay Nothing and so do their answers.
			If Not (oWindow.ParentWindow Is Nothing) Then
				Dim oQG As WeltaRia.QuestionGroup

				oQG = Nothing

                If (Q2_UnitType_SwingOrientation Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oQG, Q2_UnitType_SwingOrientation)
                End If

                If (Q5_UnitType_OperationVenting Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oQG, Q5_UnitType_OperationVenting)
                End If
            End If

            If Not (Q2_UnitType_SwingOrientation Is Nothing) Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If

            If Not (Q5_UnitType_OperationVenting Is Nothing) Then
                QV5_UnitType_OperationVentingAnswer = Q5_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
        End Sub

		<WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
			If (oWindow Is Nothing) Then
				Exit Sub
			End If

            ' Hardware is resolved in its own method, separate from Unit Type, so a missing
            ' Hardware group affects only Q4 and its answer.
            Group3_Hardware = oWindow.QuestionGroups("Hardware")

			If Not (Group3_Hardware Is Nothing) Then
                Q4_Hardware_HardwareType = Group3_Hardware.Questions("Hardware Type")
            End If

			If Not (oWindow.ParentWindow Is Nothing) Then
				Dim oQG As WeltaRia.QuestionGroup

				oQG = Nothing

                If (Q4_Hardware_HardwareType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oQG, Q4_Hardware_HardwareType)
                End If
            End If

            If Not (Q4_Hardware_HardwareType Is Nothing) Then
                QV4_Hardware_HardwareTypeAnswer = Q4_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub

		''' <summary>
		''' InitQuestions1 and InitQuestions2 fill separate fields, so swapping their order would
		''' not change the result.
		''' </summary>
		<WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
			MyBase.New()
			Me.oWindow = oWindow

			InitQuestions1()
			InitQuestions2()
		End Sub
	End Class

    ''' <summary>
    ''' Holds the Level 40 Security Package and Hinge Type answers from the Hardware group, plus a
    ''' pair of client-French fields.
    ''' </summary>
    Private Class WindowInfo_WNAIV430
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' Starts True, while CF_IsClientFrench starts False. No method in this file assigns either
        ''' field, so after construction they read True and False.
        ''' </summary>
        Public CFNotSet_IsClientFrench As Boolean = True

        Public CF_IsClientFrench As Boolean

        Public Group1_Hardware As WeltaRia.QuestionGroup

        Public Q2_Hardware_Level40SecurityPackage As WeltaRia.Question

        Public QV2_Hardware_Level40SecurityPackageAnswer As String

        Public Q3_Hardware_HingeType As WeltaRia.Question

        Public QV3_Hardware_HingeTypeAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' Both Hardware questions depend on this one group lookup. If the lookup returns
            ' Nothing, both go to the parent search.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")

            If Not (Group1_Hardware Is Nothing) Then
                Q2_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")

                Q3_Hardware_HingeType = Group1_Hardware.Questions("Hinge Type")
            End If

            ' Each question is checked on its own, so the parent is searched only for the ones the
            ' local group lacked.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                If (Q2_Hardware_Level40SecurityPackage Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", oQG, Q2_Hardware_Level40SecurityPackage)
                End If

                If (Q3_Hardware_HingeType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", oQG, Q3_Hardware_HingeType)
                End If
            End If

            ' Both answers are filled independently; one can be set while the other stays Nothing.
            If Not (Q2_Hardware_Level40SecurityPackage Is Nothing) Then
                QV2_Hardware_Level40SecurityPackageAnswer = Q2_Hardware_Level40SecurityPackage.CurrentAnswerBackendName
            End If

            If Not (Q3_Hardware_HingeType Is Nothing) Then
                QV3_Hardware_HingeTypeAnswer = Q3_Hardware_HingeType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only InitQuestions1 runs, so this class never reads the product type.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the Bore Requirements and Hardware Type answers from the Hardware group, using the
    ''' same local-then-parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIV545
        Public oWindow As WeltaRia.AWindow

        Public Group1_Hardware As WeltaRia.QuestionGroup

        Public Q2_Hardware_BoreRequirements As WeltaRia.Question

        Public QV2_Hardware_BoreRequirementsAnswer As String

        Public Q3_Hardware_HardwareType As WeltaRia.Question

        Public QV3_Hardware_HardwareTypeAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            Group1_Hardware = oWindow.QuestionGroups("Hardware")

            If Not (Group1_Hardware Is Nothing) Then
                Q2_Hardware_BoreRequirements = Group1_Hardware.Questions("Bore Requirements")

                Q3_Hardware_HardwareType = Group1_Hardware.Questions("Hardware Type")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                ' Uses the same group and question names as the local lookup, so renaming one
                ' requires renaming both.
                If (Q2_Hardware_BoreRequirements Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Bore Requirements", oQG, Q2_Hardware_BoreRequirements)
                End If

                If (Q3_Hardware_HardwareType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oQG, Q3_Hardware_HardwareType)
                End If
            End If

            If Not (Q2_Hardware_BoreRequirements Is Nothing) Then
                QV2_Hardware_BoreRequirementsAnswer = Q2_Hardware_BoreRequirements.CurrentAnswerBackendName
            End If

            ' Hardware Type here comes from this window's own Hardware group or its parent, just
            ' as in the other classes that read it.
            If Not (Q3_Hardware_HardwareType Is Nothing) Then
                QV3_Hardware_HardwareTypeAnswer = Q3_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the window's product type; WNAIV660 below has the same fields and logic.
    ''' </summary>
    Private Class WindowInfo_WNAIV620
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' Stays 0 when the window is Nothing, because InitOtherFields then returns before reading
        ''' ProductType.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' The enum value is stored as it is, unlike WNAIV1040, which keeps its text form.
            iPType = oWindow.ProductType
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Does the same as WNAIV620: it stores the window and its product type and nothing else.
    ''' </summary>
    Private Class WindowInfo_WNAIV660
        Public oWindow As WeltaRia.AWindow

        Public iPType As WeltaRia.ProductTypes = 0

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            iPType = oWindow.ProductType
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the single Ship Early answer from the Unit Type group.
    ''' </summary>
    Private Class WindowInfo_WNAIV1122
        Public oWindow As WeltaRia.AWindow

        Public Group1_UnitType As WeltaRia.QuestionGroup

        Public Q2_UnitType_ShipEarly As WeltaRia.Question

        Public QV2_UnitType_ShipEarlyAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not (Group1_UnitType Is Nothing) Then
                Q2_UnitType_ShipEarly = Group1_UnitType.Questions("Ship Early")
            End If

            ' The parent is consulted only when Ship Early was not in this window's Unit Type
            ' group or the group itself was missing.
            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                If (Q2_UnitType_ShipEarly Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Ship Early", oQG, Q2_UnitType_ShipEarly)
                End If
            End If

            If Not (Q2_UnitType_ShipEarly Is Nothing) Then
                QV2_UnitType_ShipEarlyAnswer = Q2_UnitType_ShipEarly.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Collects nine answers across four groups (four from Frame, two from Screen, two from Unit
    ''' Type and one from Hardware) plus the product type as text.
    ''' </summary>
    Private Class WindowInfo_WNAIV1040
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' Holds the product type in text form from ProductType.ToString(), and stays Nothing when
        ''' the window is Nothing.
        ''' </summary>
        Public sPType As String

        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_AnodizedSillExtension As WeltaRia.Question

        Public QV2_Frame_AnodizedSillExtensionAnswer As String

        Public Q3_Frame_BrickmouldorNailFin As WeltaRia.Question

        Public QV3_Frame_BrickmouldorNailFinAnswer As String

        Public Q4_Frame_BrickmouldInstallation As WeltaRia.Question

        Public QV4_Frame_BrickmouldInstallationAnswer As String

        ''' <summary>
        ''' Despite its number, Q10 belongs to the Frame group and is loaded with the other Frame
        ''' questions in InitQuestions1.
        ''' </summary>
        Public Q10_Frame_InteriorJambExtensionApplicationMethod As WeltaRia.Question

        Public QV10_Frame_InteriorJambExtensionApplicationMethodAnswer As String

        Public Group5_Screen As WeltaRia.QuestionGroup

        Public Q6_Screen_ScreenOption As WeltaRia.Question

        Public QV6_Screen_ScreenOptionAnswer As String

        Public Q7_Screen_ScreenInstallation As WeltaRia.Question

        Public QV7_Screen_ScreenInstallationAnswer As String

        Public Group8_UnitType As WeltaRia.QuestionGroup

        Public Q9_UnitType_Assembly As WeltaRia.Question

        Public QV9_UnitType_AssemblyAnswer As String

        ''' <summary>
        ''' Q11 belongs to Unit Type and is loaded alongside Q9 in InitQuestions3.
        ''' </summary>
        Public Q11_UnitType_TopliteInstallation As WeltaRia.Question

        Public QV11_UnitType_TopliteInstallationAnswer As String

        Public Group12_Hardware As WeltaRia.QuestionGroup

        Public Q13_Hardware_HardwareType As WeltaRia.Question

        Public QV13_Hardware_HardwareTypeAnswer As String

        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            sPType = oWindow.ProductType.ToString()
        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' All four Frame questions depend on this one lookup. A missing group sends every one
            ' of them to the parent search.
            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_AnodizedSillExtension = Group1_Frame.Questions("Anodized Sill Extension")

                Q3_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")

                Q4_Frame_BrickmouldInstallation = Group1_Frame.Questions("Brickmould Installation")

                Q10_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                If (Q2_Frame_AnodizedSillExtension Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Anodized Sill Extension", oQG, Q2_Frame_AnodizedSillExtension)
                End If

                If (Q3_Frame_BrickmouldorNailFin Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQG, Q3_Frame_BrickmouldorNailFin)
                End If

                If (Q4_Frame_BrickmouldInstallation Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Installation", oQG, Q4_Frame_BrickmouldInstallation)
                End If

                If (Q10_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", oQG, Q10_Frame_InteriorJambExtensionApplicationMethod)
                End If
            End If

            ' Each answer is guarded separately, so any mix of found and missing Frame questions
            ' is allowed.
            If Not (Q2_Frame_AnodizedSillExtension Is Nothing) Then
                QV2_Frame_AnodizedSillExtensionAnswer = Q2_Frame_AnodizedSillExtension.CurrentAnswerBackendName
            End If

            If Not (Q3_Frame_BrickmouldorNailFin Is Nothing) Then
                QV3_Frame_BrickmouldorNailFinAnswer = Q3_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If

            If Not (Q4_Frame_BrickmouldInstallation Is Nothing) Then
                QV4_Frame_BrickmouldInstallationAnswer = Q4_Frame_BrickmouldInstallation.CurrentAnswerBackendName
            End If

            If Not (Q10_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then
                QV10_Frame_InteriorJambExtensionApplicationMethodAnswer = Q10_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' If the Screen group is missing, only Q6 and Q7 and their answers are affected.
            Group5_Screen = oWindow.QuestionGroups("Screen")

            If Not (Group5_Screen Is Nothing) Then
                Q6_Screen_ScreenOption = Group5_Screen.Questions("Screen Option")

                Q7_Screen_ScreenInstallation = Group5_Screen.Questions("Screen Installation")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                If (Q6_Screen_ScreenOption Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Option", oQG, Q6_Screen_ScreenOption)
                End If

                If (Q7_Screen_ScreenInstallation Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Installation", oQG, Q7_Screen_ScreenInstallation)
                End If
            End If

            If Not (Q6_Screen_ScreenOption Is Nothing) Then
                QV6_Screen_ScreenOptionAnswer = Q6_Screen_ScreenOption.CurrentAnswerBackendName
            End If

            If Not (Q7_Screen_ScreenInstallation Is Nothing) Then
                QV7_Screen_ScreenInstallationAnswer = Q7_Screen_ScreenInstallation.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions3()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' Looks up Unit Type again, independently of any other class; each WindowInfo instance
            ' holds its own group and question handles.
            Group8_UnitType = oWindow.QuestionGroups("Unit Type")

            If Not (Group8_UnitType Is Nothing) Then
                Q9_UnitType_Assembly = Group8_UnitType.Questions("Assembly")

                Q11_UnitType_TopliteInstallation = Group8_UnitType.Questions("Toplite Installation")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                If (Q9_UnitType_Assembly Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQG, Q9_UnitType_Assembly)
                End If

                If (Q11_UnitType_TopliteInstallation Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Toplite Installation", oQG, Q11_UnitType_TopliteInstallation)
                End If
            End If

            If Not (Q9_UnitType_Assembly Is Nothing) Then
                QV9_UnitType_AssemblyAnswer = Q9_UnitType_Assembly.CurrentAnswerBackendName
            End If

            If Not (Q11_UnitType_TopliteInstallation Is Nothing) Then
                QV11_UnitType_TopliteInstallationAnswer = Q11_UnitType_TopliteInstallation.CurrentAnswerBackendName
            End If
        End Sub

        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions4()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            ' The single Hardware question follows the same pattern. Its answer stays Nothing if
            ' neither the window nor its parent has it.
            Group12_Hardware = oWindow.QuestionGroups("Hardware")

            If Not (Group12_Hardware Is Nothing) Then
                Q13_Hardware_HardwareType = Group12_Hardware.Questions("Hardware Type")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                If (Q13_Hardware_HardwareType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Hardware Type", oQG, Q13_Hardware_HardwareType)
                End If
            End If

            If Not (Q13_Hardware_HardwareType Is Nothing) Then
                QV13_Hardware_HardwareTypeAnswer = Q13_Hardware_HardwareType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Each Init touches only its own group's fields, so the five calls are independent and a
        ''' missing group affects only the fields of that call.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            MyBase.New()
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNAIV1128
        Public oWindow As WeltaRia.AWindow

        ''' <summary>
        ''' Taken from the window's SeriesID and stays 0 when the window is Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        Public Group1_Frame As WeltaRia.QuestionGroup

        Public Q2_Frame_JambWidth As WeltaRia.Question

        Public QV2_Frame_JambWidthAnswer As String

        ''' <summary>
        ''' Free-numeric question: its value is read through CurrentFloatValue into
        ''' QV3_Frame_BaseJambDepthFloatValue rather than as a backend-name string.
        ''' </summary>
        Public Q3_Frame_BaseJambDepthFreeNumeric As WeltaRia.Question

        Public Q4_Frame_OtherJambExtensionWidth As WeltaRia.Question

        Public QV4_Frame_OtherJambExtensionWidthAnswer As String

        ''' <summary>
        ''' Also free-numeric; its value goes through CurrentFloatValue into
        ''' QV5_Frame_CustomJambOverallWidthFloatValue.
        ''' </summary>
        Public Q5_Frame_CustomJambOverallWidthFreeNumeric As WeltaRia.Question

        Public Q6_Frame_InteriorJambExtensionApplicationMethod As WeltaRia.Question

        Public QV6_Frame_InteriorJambExtensionApplicationMethodAnswer As String

        Public Group7_Hardware As WeltaRia.QuestionGroup

        Public Q8_Hardware_Footlock As WeltaRia.Question

        Public QV8_Hardware_FootlockAnswer As String

        ''' <summary>
        ''' Despite their numbers, Q11 and Q17 sit in the Hardware group and are loaded with Q8 in
        ''' InitQuestions2.
        ''' </summary>
        Public Q11_Hardware_SecurityBar As WeltaRia.Question

        Public QV11_Hardware_SecurityBarAnswer As String

        Public Q17_Hardware_LockType As WeltaRia.Question

        Public QV17_Hardware_LockTypeAnswer As String

        Public Group9_UnitType As WeltaRia.QuestionGroup

        Public Q10_UnitType_OperatingPanelExteriorView As WeltaRia.Question

        Public QV10_UnitType_OperatingPanelExteriorViewAnswer As String

        Public Q13_UnitType_ProductBranding As WeltaRia.Question

        Public QV13_UnitType_ProductBrandingAnswer As String

        Public Group14_Screen As WeltaRia.QuestionGroup

        Public Q15_Screen_ScreenOption As WeltaRia.Question

        Public QV15_Screen_ScreenOptionAnswer As String

        Public Q16_Screen_ScreenHandleHeight As WeltaRia.Question

        Public QV16_Screen_ScreenHandleHeightAnswer As String

        Public D12_FrameHeightFree As WeltaRia.Dimension

        ''' <summary>
        ''' Copies the series ID and product type. Both keep their defaults when the window is
        ''' Nothing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitOtherFields()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            iSeriesID = oWindow.SeriesID

            iPType = oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Loads five Frame questions with the usual two passes, then reads their answers in two
        ''' ways: backend names for the choice questions, and CurrentFloatValue for Base Jamb Depth
        ''' and Custom Jamb Overall Width.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions1()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")

            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")

                Q3_Frame_BaseJambDepthFreeNumeric = Group1_Frame.Questions("Base Jamb Depth")

                Q4_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")

                Q5_Frame_CustomJambOverallWidthFreeNumeric = Group1_Frame.Questions("Custom Jamb Overall Width")

                Q6_Frame_InteriorJambExtensionApplicationMethod = Group1_Frame.Questions("Interior Jamb Extension Application Method")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                If (Q2_Frame_JambWidth Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQG, Q2_Frame_JambWidth)
                End If

                If (Q3_Frame_BaseJambDepthFreeNumeric Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oQG, Q3_Frame_BaseJambDepthFreeNumeric)
                End If

                If (Q4_Frame_OtherJambExtensionWidth Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oQG, Q4_Frame_OtherJambExtensionWidth)
                End If

                If (Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Jamb Overall Width", oQG, Q5_Frame_CustomJambOverallWidthFreeNumeric)
                End If

                If (Q6_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Jamb Extension Application Method", oQG, Q6_Frame_InteriorJambExtensionApplicationMethod)
                End If
            End If

            If Not (Q2_Frame_JambWidth Is Nothing) Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If

            ' Numeric read: if Base Jamb Depth is found neither locally nor through the parent,
            ' the float field keeps whatever value it held before.
            If Not (Q3_Frame_BaseJambDepthFreeNumeric Is Nothing) Then
                QV3_Frame_BaseJambDepthFloatValue = Q3_Frame_BaseJambDepthFreeNumeric.CurrentFloatValue
            End If

            If Not (Q4_Frame_OtherJambExtensionWidth Is Nothing) Then
                QV4_Frame_OtherJambExtensionWidthAnswer = Q4_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If

            If Not (Q5_Frame_CustomJambOverallWidthFreeNumeric Is Nothing) Then
                QV5_Frame_CustomJambOverallWidthFloatValue = Q5_Frame_CustomJambOverallWidthFreeNumeric.CurrentFloatValue
            End If

            If Not (Q6_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then
                QV6_Frame_InteriorJambExtensionApplicationMethodAnswer = Q6_Frame_InteriorJambExtensionApplicationMethod.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Resolves Footlock, Security Bar and Lock Type from the Hardware group, falling back to
        ''' the parent for each one that is missing.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> Private Sub InitQuestions2()
            If (oWindow Is Nothing) Then
                Exit Sub
            End If

            Group7_Hardware = oWindow.QuestionGroups("Hardware")

            If Not (Group7_Hardware Is Nothing) Then
                Q8_Hardware_Footlock = Group7_Hardware.Questions("Footlock")

                Q11_Hardware_SecurityBar = Group7_Hardware.Questions("Security Bar")

                Q17_Hardware_LockType = Group7_Hardware.Questions("Lock Type")
            End If

            If Not (oWindow.ParentWindow Is Nothing) Then
                Dim oQG As WeltaRia.QuestionGroup

                oQG = Nothing

                If (Q8_Hardware_Footlock Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", oQG, Q8_Hardware_Footlock)
                End If

                If (Q11_Hardware_SecurityBar Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Security Bar", oQG, Q11_Hardware_SecurityBar)
                End If

                If (Q17_Hardware_LockType Is Nothing) Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", oQG, Q17_Hardware_LockType)
                End If
            End If

            ' The three hardware answers are copied independently, so any of them may stay Nothing
            ' while the others are set.
            If Not (Q8_Hardware_Footlock Is Nothing) Then
                QV8_Hardware_FootlockAnswer = Q8_Hardware_Footlock.CurrentAnswerBackendName
            End If

            If Not (Q11_Hardware_SecurityBar Is Nothing) Then
                QV11_Hardware_SecurityBarAnswer = Q11_Hardware_SecurityBar.CurrentAnswerBackendName
            End If

            If Not (Q17_Hardware_LockType Is Nothing) Then
                QV17_Hardware_LockTypeAnswer = Q17_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

    End Class

End Class
