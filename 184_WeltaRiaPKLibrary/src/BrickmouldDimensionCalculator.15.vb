' Keeps a transom's answers in step with the main product beside it, and runs the ordered chains
' of glass and slab filters for panels, sidelites and transoms. Each transom routine picks a
' partner window from the windows of the transom's ParentCommon, reads that window's frame,
' moulding or color answers, and writes them into the transom's matching questions as system
' answers, then locks them. SetTransomColorCorrespondance does the color work: paint first, then
' hinge or slider frame color, because the slider step reads the transom paint answer the paint
' step has just written. The filtering entry points only call other filters, choosing the chain
' from series, product type, sidelite glass and glass-manufacturer state. Every transom routine
' catches and discards any exception, so a failure ends it early but keeps the answers already
' written.
Imports WeltaRia.Utilities
Imports WeltaRia.Utilities.SharedAppConfig
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class BrickmouldDimensionCalculator
 Inherits GeneratedScript_TransformLogic
#Region "T3 - Global Functions"

 ''' <summary>
 ''' Copies the partner's exterior and interior frame material answers onto the transom and locks
 ''' them. If no partner is found, or the transom has no ParentCommon, nothing changes.
 ''' </summary>
 Private Sub SetTransomCapping(ByVal transom As Window)
   Try

     Dim Parent As Window = Nothing
     Dim sibling As Window

     ' The partner is the first window in the collection for which IsTransom is False. Collection
     ' order therefore decides the partner when several non-transom windows exist.
     If Not (transom.ParentCommon Is Nothing) Then
       For Each sibling In transom.ParentCommon.Windows
         If IsTransom(sibling) = False Then
           Parent = sibling
           Exit For
         End If
       Next
     End If
     If Not (Parent Is Nothing) Then
       Dim QParentFrameExtM As Question = GetQuestion(Parent, qgFRAME, qFRAME__EXTERIOR_FRAME_MATERIAL)
       Dim QParentFrameIntM As Question
       Dim QTransomFrameExtM As Question = GetQuestion(transom, qgFRAME, qFRAME__EXTERIOR_FRAME_MATERIAL)
       ' The exterior copy is skipped only when the partner is a hinge door and the transom's
       ' frame material backend name contains "PVC". The interior copy below runs in every case.
       If CSSharedFunctions.IsThisAHingeDoor(Parent) AndAlso (GetAnswerBackendName(transom, qgFRAME, qFRAME__TRANSOM_FRAME_MATERIAL).Contains("PVC")) = True Then
         'PVC transom on a hinge door keeps its own exterior frame material
       Else
         If Not (QParentFrameExtM Is Nothing) AndAlso Not (QTransomFrameExtM Is Nothing) Then
           ' Reads CurrentAnswer.BackendName without a check. If the partner has no current
           ' answer, the exception is caught and the interior step below is skipped too.
           QTransomFrameExtM.SetCurrentAnswerByAnswerNameAndAnsweredBy(QParentFrameExtM.CurrentAnswer.BackendName, AnsweredBy.System)
           QTransomFrameExtM.Locked = True

         End If

       End If

       ' Runs whatever the hinge/PVC test gave, so the interior material always follows the
       ' partner when both questions exist.
       QParentFrameIntM = GetQuestion(Parent, qgFRAME, qFRAME__INTERIOR_FRAME_MATERIAL)
       Dim QTransomFrameIntM As Question = GetQuestion(transom, qgFRAME, qFRAME__INTERIOR_FRAME_MATERIAL)
       If Not (QParentFrameIntM Is Nothing) AndAlso Not (QTransomFrameIntM Is Nothing) Then
         QTransomFrameIntM.SetCurrentAnswerByAnswerNameAndAnsweredBy(QParentFrameIntM.CurrentAnswer.BackendName, AnsweredBy.System)
         QTransomFrameIntM.Locked = True
       End If
     End If
   Catch Ex As Exception

   End Try
 End Sub
 ''' <summary>
 ''' Copies the first hinge door's PVC multipurpose moulding answer onto every transom in the same
 ''' ParentCommon whose transom frame material contains "WOOD". SourceWindow only supplies that
 ''' ParentCommon.
 ''' </summary>
 Private Sub ManageTransomMultipurposeMoulding(ByVal SourceWindow As Window)
   Dim sibling As Window
   Dim Parentwindow As Window
   Try
     If Not SourceWindow Is Nothing AndAlso SourceWindow.ParentCommon IsNot Nothing Then
       Dim projVar As MIREVELCommon = SourceWindow.ParentCommon

       Parentwindow = Nothing
       ' The partner here is the first hinge door, not the first non-transom as in the other
       ' routines. With no hinge door, no transom is touched.
       For Each sibling In projVar.Windows
         If (CSSharedFunctions.IsThisAHingeDoor(sibling) = True) Then
           Parentwindow = sibling
           Exit For
         End If
       Next


       If Not Parentwindow Is Nothing Then
         Dim QParentMult As Object = GetQuestion(Parentwindow, qgFRAME, qFRAME__PVC_MULTIPURPOSE_MOULDING)
         ' Walks all windows again, so every wood transom is updated, not just SourceWindow.
         For Each sibling In projVar.Windows
           If sibling.ProductType = ProductTypes.Transom Then

             If GetAnswerBackendName(sibling, qgFRAME, qFRAME__TRANSOM_FRAME_MATERIAL).Contains("WOOD") = True Then
               Dim QTransomMult As Question = GetQuestion(sibling, qgFRAME, qFRAME__PVC_MULTIPURPOSE_MOULDING)
               If Not (QTransomMult Is Nothing) AndAlso Not (QParentMult Is Nothing) Then
                 ' Assigns the answer object directly instead of setting it by backend name with
                 ' AnsweredBy.System, as the other routines do.
                 QTransomMult.CurrentAnswer = QParentMult.CurrentAnswer
                 QTransomMult.Locked = True
               End If

             End If
           End If
         Next
       End If
     End If

   Catch Ex As Exception

   End Try
 End Sub
 ''' <summary>
 ''' Finds the same partner as SetTransomCapping, copies paint settings, then frame color by door
 ''' kind. A partner that is neither a hinge nor a slider door gets only the paint step.
 ''' </summary>
 Private Sub SetTransomColorCorrespondance(ByVal transom As Window)
   Try
     Dim Parent As Window = Nothing
     Dim sibling As Window

     If Not (transom.ParentCommon Is Nothing) Then
       For Each sibling In transom.ParentCommon.Windows
         If IsTransom(sibling) = False Then
           Parent = sibling
           Exit For
         End If
       Next
     End If
     If Not (Parent Is Nothing) Then
       ' Paint must run first. The slider frame step reads the transom's paint answer to decide
       ' whether to force White #141.
       SetTransomColorCorrespondance_ManagePaint(Parent, transom)
       If CSSharedFunctions.IsThisAHingeDoor(Parent) = True Then
         SetTransomColorCorrespondance_ManageFrame_Hinge(Parent, transom)
       Else
         If IsThisASliderDoor(Parent) = True Then
           SetTransomColorCorrespondance_ManageFrame_Slider(Parent, transom)

         End If
       End If
     End If
   Catch Ex As Exception

   End Try
 End Sub
 Private Sub SetTransomColorCorrespondance_ManagePaint(ByVal baseProduct As Window, ByVal transom As Window)
   Try
     ' Each test compares the backend name with an upper-cased literal, so it matches only when
     ' the stored backend name is upper case.
     Dim PaintFlag As Boolean = False
     '*********************
     ' Paint
     '*********************


     If GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__PAINT) = "Yes (Exterior and Interior Same)".ToUpper Then
       SetTransomColorCorrespondance_CopyPaintColor(baseProduct, transom, qCOLORFINISH__PAINT, qCOLORFINISH__EXT_INT_PAINT_COLOR, qCOLORFINISH__EXT_INT_COLOR_MATCH_DESC, True)
       PaintFlag = True


     End If

     ' "Yes (Exterior and Interior Different)" satisfies this test and the interior test below, so
     ' both sides are copied for that answer.
     If GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__PAINT) = "Exterior".ToUpper OrElse GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__PAINT) = "Yes (Exterior and Interior Different)".ToUpper Then
       ' With exterior "painted different colors", the frame color drives the copy. Otherwise the
       ' single exterior paint color is used.
       If GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__EXTERIOR_COLOR) = "Exterior painted different colors".ToUpper Then

         ' An empty or "NO PAINT" frame color copies nothing and leaves PaintFlag unchanged.
         If GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__EXT_FRAME_COLOR) <> "" AndAlso GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__EXT_FRAME_COLOR) <> "NO PAINT" Then

           SetTransomColorCorrespondance_CopyPaintColor(baseProduct, transom, qCOLORFINISH__PAINT, qCOLORFINISH__EXT_FRAME_COLOR, qCOLORFINISH__EXT_FRAME_COLOR_MATCH_DESC, True)
           PaintFlag = True
         End If
       Else
         SetTransomColorCorrespondance_CopyPaintColor(baseProduct, transom, qCOLORFINISH__PAINT, qCOLORFINISH__EXT_PAINT_COLOR, qCOLORFINISH__EXT_COLOR_MATCH_DESC, True)
         PaintFlag = True

       End If

     End If

     If GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__PAINT) = "Interior".ToUpper OrElse GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__PAINT) = "Yes (Exterior and Interior Different)".ToUpper Then
       If GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__INTERIOR_COLOR) = "Interior painted different colors".ToUpper Then
         If GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__INT_FRAME_COLOR) <> "" AndAlso GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__INT_FRAME_COLOR) <> "NO PAINT" Then


           SetTransomColorCorrespondance_CopyPaintColor(baseProduct, transom, qCOLORFINISH__PAINT, qCOLORFINISH__INT_FRAME_COLOR, qCOLORFINISH__INT_FRAME_COLOR_MATCH_DESC, False)
           PaintFlag = True

         End If
       Else

         SetTransomColorCorrespondance_CopyPaintColor(baseProduct, transom, qCOLORFINISH__PAINT, qCOLORFINISH__INT_PAINT_COLOR, qCOLORFINISH__INT_COLOR_MATCH_DESC, False)
         PaintFlag = True
       End If

     End If
     ' PaintFlag decides the transom's final paint answer. Example: paint "EXTERIOR", exterior
     ' color "EXTERIOR PAINTED DIFFERENT COLORS", frame color "NO PAINT": nothing is copied,
     ' PaintFlag stays False, and the transom's paint becomes "No".
     Dim QBPaint As Question = GetQuestion(baseProduct, qgCOLORFINISH, qCOLORFINISH__PAINT)
     Dim QTransomPaint As Question = GetQuestion(transom, qgCOLORFINISH, qCOLORFINISH__PAINT)
     If Not (QBPaint Is Nothing) AndAlso Not (QTransomPaint Is Nothing) Then
       If PaintFlag = True Then
         QTransomPaint.SetCurrentAnswerByAnswerNameAndAnsweredBy(QBPaint.CurrentAnswer.BackendName, AnsweredBy.System)
       Else
         QTransomPaint.SetCurrentAnswerByAnswerNameAndAnsweredBy("No", AnsweredBy.System)
       End If
       QTransomPaint.Locked = True

     End If
   Catch Ex As Exception

   End Try
 End Sub
 ''' <summary>
 ''' Copies one paint answer, one color answer and one match description from base to transom.
 ''' exteriorPaint only chooses the fallback questions when the transom's own color question is
 ''' hidden.
 ''' </summary>
 Private Sub SetTransomColorCorrespondance_CopyPaintColor(ByVal baseProduct As Window, ByVal transom As Window, ByVal paintQName As String, ByVal paintColorQName As String, ByVal paintColorMatchQName As String, ByVal exteriorPaint As Boolean)
   Try
     Dim QBPaint As Question = GetQuestion(baseProduct, qgCOLORFINISH, paintQName)
     Dim QTransomPaint As Question = GetQuestion(transom, qgCOLORFINISH, paintQName)

     If Not (QBPaint Is Nothing) AndAlso Not (QTransomPaint Is Nothing) Then
       QTransomPaint.SetCurrentAnswerByAnswerNameAndAnsweredBy(QBPaint.CurrentAnswer.BackendName, AnsweredBy.System)
       QTransomPaint.Locked = True
       Dim QBColor As Question = GetQuestion(baseProduct, qgCOLORFINISH, paintColorQName)
       Dim QTransomColor As Question = GetQuestion(transom, qgCOLORFINISH, paintColorQName)
       If Not (QBColor Is Nothing) AndAlso Not (QTransomColor Is Nothing) Then

         Dim QBColorMatchDesc As Question = GetQuestion(baseProduct, qgCOLORFINISH, paintColorMatchQName)
         Dim QTransomColorMatchDesc As Question = GetQuestion(transom, qgCOLORFINISH, paintColorMatchQName)

         ' Example: the base uses EXT_FRAME_COLOR but the transom's EXT_FRAME_COLOR is hidden. The
         ' color then goes into the transom's EXT_PAINT_COLOR and EXT_COLOR_MATCH_DESC instead.
         If QTransomColor.Visible = False Then
           If exteriorPaint = True Then
             QTransomColor = GetQuestion(transom, qgCOLORFINISH, qCOLORFINISH__EXT_PAINT_COLOR)
             QTransomColorMatchDesc = GetQuestion(transom, qgCOLORFINISH, qCOLORFINISH__EXT_COLOR_MATCH_DESC)
           Else

             QTransomColor = GetQuestion(transom, qgCOLORFINISH, qCOLORFINISH__INT_PAINT_COLOR)
             QTransomColorMatchDesc = GetQuestion(transom, qgCOLORFINISH, qCOLORFINISH__INT_COLOR_MATCH_DESC)
           End If
         End If

         ' The fallback question is not null-checked. If it is missing, the exception is caught
         ' and the match description is not copied.
         QTransomColor.SetCurrentAnswerByAnswerNameAndAnsweredBy(QBColor.CurrentAnswer.BackendName, AnsweredBy.System)
         QTransomColor.Locked = True
         ' The description is copied as a free-text string, and only when the base's description
         ' question is visible.
         If Not (QBColorMatchDesc Is Nothing) AndAlso QBColorMatchDesc.Visible = True AndAlso Not (QTransomColorMatchDesc Is Nothing) Then
           QTransomColorMatchDesc.CurrentStringValue = QBColorMatchDesc.CurrentStringValue
           QTransomColorMatchDesc.Locked = True

         End If


       End If
     End If
   Catch Ex As Exception

   End Try
 End Sub
 ''' <summary>
 ''' For slider partners, copies the visible Base Color and exterior aluminum base color to the
 ''' transom. The interior aluminum color is handled only for VISTASlider.
 ''' </summary>
 Private Sub SetTransomColorCorrespondance_ManageFrame_Slider(ByVal baseProduct As Window, ByVal transom As Window)
   Dim frameStyle As String
   Dim sValue As String
   Try
     'get color question for frame

     Dim QBaseFrameColor As Question = GetQuestion(baseProduct, "Base Color", "Base Color")
     Dim QBaseFrameColorExtAluminumBaseColor As Question = GetQuestion(baseProduct, "Base Color", qBASECOLOR__EXTERIOR_ALUMINUM_BASE_COLOR)
     Dim QBaseFrameColorIntAluminumBaseColor As Question = GetQuestion(baseProduct, "Base Color", qBASECOLOR__INTERIOR_ALUMINUM_BASE_COLOR)
     Dim QTransomFrameColor As Question = GetQuestion(transom, "Base Color", "Base Color")
     Dim QTransomFrameColorExtAluminumBaseColor As Question = GetQuestion(transom, "Base Color", qBASECOLOR__EXTERIOR_ALUMINUM_BASE_COLOR)
     Dim QTransomFrameColorIntAluminumBaseColor As Question = GetQuestion(transom, "Base Color", qBASECOLOR__INTERIOR_ALUMINUM_BASE_COLOR)

     ' Only the base question's visibility is tested. The transom question is used unchecked, so
     ' if it is missing the routine stops at that point.
     If Not (QBaseFrameColor Is Nothing) Then

       If QBaseFrameColor.Visible = True Then
         QTransomFrameColor.SetCurrentAnswerByAnswerNameAndAnsweredBy(QBaseFrameColor.CurrentAnswer.BackendName, AnsweredBy.System)
         QTransomFrameColor.Locked = True
       End If
     End If
     If Not (QBaseFrameColorExtAluminumBaseColor Is Nothing) Then
       If QBaseFrameColorExtAluminumBaseColor.Visible = True Then
         QTransomFrameColorExtAluminumBaseColor.SetCurrentAnswerByAnswerNameAndAnsweredBy(QBaseFrameColorExtAluminumBaseColor.CurrentAnswer.BackendName, AnsweredBy.System)
         QTransomFrameColorExtAluminumBaseColor.Locked = True
       End If


     End If

     ' A VISTASlider interior aluminum color other than "WHITE #141" is pushed into the transom's
     ' interior paint by Set2Plus2Color with exteriorPaint False.
     If baseProduct.SeriesID = SeriesList.VISTASlider Then
       If Not (QBaseFrameColorIntAluminumBaseColor Is Nothing) Then
         If QBaseFrameColorIntAluminumBaseColor.Visible = True Then
           sValue = GetAnswerBackendName(baseProduct, "Base Color", qBASECOLOR__INTERIOR_ALUMINUM_BASE_COLOR)
           If sValue <> "WHITE #141" Then
             SetTransomColorCorrespondance_Set2Plus2Color(transom, sValue, False)
           End If

         End If
       End If
     End If


     ' Reads the transom's paint answer, which ManagePaint has already set. It may also have been
     ' changed by Set2Plus2Color just above.
     frameStyle = GetAnswerBackendName(transom, qgCOLORFINISH, qCOLORFINISH__PAINT)

     ' When the transom is painted on both sides, its Base Color is forced to White #141. This
     ' overrides the value copied from the base earlier.
     If frameStyle = "YES (EXTERIOR AND INTERIOR DIFFERENT)" OrElse frameStyle = "YES (EXTERIOR AND INTERIOR SAME)" Then
       QTransomFrameColor.SetCurrentAnswerByAnswerNameAndAnsweredBy("White #141", AnsweredBy.System)
       QTransomFrameColor.Locked = True
     End If
   Catch Ex As Exception

   End Try
 End Sub
 ''' <summary>
 ''' Sets the transom's frame color from the hinge partner's frame options color, picking the
 ''' question by the transom's exterior frame material.
 ''' </summary>
 Private Sub SetTransomColorCorrespondance_ManageFrame_Hinge(ByVal baseProduct As Window, ByVal transom As Window)
   Dim QTransomFrameColor As Question
   Try
     'get color question for frame
     QTransomFrameColor = GetQuestion(transom, "Base Color", "Base Color")
     ' PVC uses Base Color and ALUM uses the exterior aluminum base color. Any other material
     ' keeps the Base Color question fetched just above.
     If GetAnswerBackendName(transom, qgFRAME, qFRAME__EXTERIOR_FRAME_MATERIAL).Contains("PVC") Then
       QTransomFrameColor = GetQuestion(transom, "Base Color", "Base Color")
     Else
       If GetAnswerBackendName(transom, qgFRAME, qFRAME__EXTERIOR_FRAME_MATERIAL).Contains("ALUM") Then
         QTransomFrameColor = GetQuestion(transom, "Base Color", qBASECOLOR__EXTERIOR_ALUMINUM_BASE_COLOR)
       End If
     End If


     If Not (QTransomFrameColor Is Nothing) Then
       ' Any frame options color containing "137" gives the cream answer. Every other value,
       ' including empty, gives White #141.
       If GetAnswerBackendName(baseProduct, qgCOLORFINISH, qCOLORFINISH__FRAME_OPTIONS_COLOR).Contains("137") Then
         ' The cream answer's name differs by question: aluminum questions use "White #137
         ' (Cream)" and the others use "Cream White #137".
         If QTransomFrameColor.BackendName.ToUpper.Contains("ALUM") Then
           QTransomFrameColor.SetCurrentAnswerByAnswerNameAndAnsweredBy("White #137 (Cream)", AnsweredBy.System)
         Else
           QTransomFrameColor.SetCurrentAnswerByAnswerNameAndAnsweredBy("Cream White #137", AnsweredBy.System)
         End If
         QTransomFrameColor.Locked = True
       Else
         QTransomFrameColor.SetCurrentAnswerByAnswerNameAndAnsweredBy("White #141", AnsweredBy.System)
         QTransomFrameColor.Locked = True
       End If
     End If

   Catch Ex As Exception

   End Try
 End Sub

 'paintColorName is like "White #137 (Cream)"
 Private Sub SetTransomColorCorrespondance_Set2Plus2Color(ByVal transom As Window, ByVal paintColorName As String, ByVal exteriorPaint As Boolean)
   Dim QPaint As Question
   Try
     ' Any color containing "COMMERCIAL BROWN", in any case, is replaced with a fixed answer name
     ' before being written.
     Dim colorName As String = paintColorName
     If colorName.ToUpper.Contains("COMMERCIAL BROWN") Then
       colorName = "A-19 gentek commercial brown"
     End If


     ' Adds the requested side to the transom's paint answer. "NO" becomes that side alone, the
     ' opposite single side becomes "Yes (Exterior and Interior Different)", and any other answer
     ' is left unchanged.
     QPaint = GetQuestion(transom, qgCOLORFINISH, qCOLORFINISH__PAINT)
     If Not (QPaint Is Nothing) Then
       Dim changeFlag As Boolean = False
       ' Example: exteriorPaint False and transom paint "EXTERIOR" gives paint "Yes (Exterior and
       ' Interior Different)", then INT_PAINT_COLOR set to colorName and locked.
       If exteriorPaint = True Then
         If GetAnswerBackendName(transom, qgCOLORFINISH, qCOLORFINISH__PAINT) = "NO" Then
           QPaint.SetCurrentAnswerByAnswerNameAndAnsweredBy("Exterior", AnsweredBy.System)
           QPaint.Locked = True
           changeFlag = True
         ElseIf GetAnswerBackendName(transom, qgCOLORFINISH, qCOLORFINISH__PAINT) = "INTERIOR" Then
           QPaint.SetCurrentAnswerByAnswerNameAndAnsweredBy("Yes (Exterior and Interior Different)", AnsweredBy.System)
           QPaint.Locked = True
           changeFlag = True
         End If
         ' The color is written only when the paint answer changed here. A transom already painted
         ' on the requested side keeps its existing color.
         If changeFlag = True Then
           Dim QPaintColor As Question = GetQuestion(transom, qgCOLORFINISH, qCOLORFINISH__EXT_PAINT_COLOR)
           If Not (QPaintColor Is Nothing) Then
             QPaintColor.SetCurrentAnswerByAnswerNameAndAnsweredBy(colorName, AnsweredBy.System)

             QPaintColor.Locked = True

           End If
         End If
       Else
         If GetAnswerBackendName(transom, qgCOLORFINISH, qCOLORFINISH__PAINT) = "NO" Then
           QPaint.SetCurrentAnswerByAnswerNameAndAnsweredBy("Interior", AnsweredBy.System)
           QPaint.Locked = True
           changeFlag = True
         ElseIf GetAnswerBackendName(transom, qgCOLORFINISH, qCOLORFINISH__PAINT) = "EXTERIOR" Then
           QPaint.SetCurrentAnswerByAnswerNameAndAnsweredBy("Yes (Exterior and Interior Different)", AnsweredBy.System)
           QPaint.Locked = True
           changeFlag = True
         End If
         If changeFlag = True Then
           Dim QPaintColor As Question = GetQuestion(transom, qgCOLORFINISH, qCOLORFINISH__INT_PAINT_COLOR)
           If Not (QPaintColor Is Nothing) Then
             QPaintColor.SetCurrentAnswerByAnswerNameAndAnsweredBy(colorName, AnsweredBy.System)
             QPaintColor.Locked = True
           End If
         End If

       End If

     End If

   Catch Ex As Exception

   End Try
 End Sub
 ''' <summary>
 ''' Runs the custom transom glass filters in a fixed order: supplier, name, size, then caming.
 ''' </summary>
 Private Sub CallTransomPanelSizeFilteringLogic(ByVal sourcewindow As Window)

   CustomTransomGlassSupplierFiltering(sourcewindow)
   CustomTransomGlassNameFiltering(sourcewindow)
   CustomTransomGlassSizeFilter(sourcewindow)
   CustomTransomCamingFiltering(sourcewindow)


 End Sub
 ''' <summary>
 ''' There is no exception handling here, so any failure in a called filter reaches the caller and
 ''' the remaining filters in the chain are skipped.
 ''' </summary>
 Private Sub CallPanelSizeFiletringLogic(ByVal sourceWindow As Window, ByVal isdoor As Boolean)
   Dim NoDataFlag As Boolean = False


   NonCustomSideliteUnitTypeFiltering(sourceWindow)


   If NoDataFlag = True Then


     GlassSizeFilterBySlabSize(sourceWindow, isdoor)
     SlabStyleFilterByDoor(sourceWindow, isdoor)
     GlassNameFilter(sourceWindow, isdoor)
     GlassFamilyFilter(sourceWindow, isdoor)
     GlassSizeFilterDoorMaterial(sourceWindow, isdoor)
     GlassSizeFilterGlassName(sourceWindow, isdoor)

     SlabStyleFilterByGlassSize(sourceWindow, isdoor)
     CamingFilter(sourceWindow, isdoor)


     If IsSideliteWithCustomGlass(sourceWindow) = True Then

       CustomSideLiteGlassSupplierFiltering(sourceWindow)
       CustomSideLiteGlassSizeFilter(sourceWindow)
       CustomSideLiteGlassNameFiltering(sourceWindow)
       CustomSideLiteCamingFiltering(sourceWindow)
       CustomSideliteEnergyFilter(sourceWindow)


     End If

   Else

     ' Panel transoms pass True to every PanelToSize filter below. Other product types pass False.
     Dim isPanelTransom As Boolean = False
     If sourceWindow.ProductType = ProductTypes.PanelTransom Then
       isPanelTransom = True
     End If


     ' Sidelites with custom glass take a sidelite chain instead of the panel chain, unless the
     ' unit is a commodity door. Full sidelites with fixed-size decorative glass use the
     ' non-custom filter set.
     If IsSideliteWithCustomGlass(sourceWindow) = True And isCommodityDoor(sourceWindow) = False Then 'VP-1469 - Do not filter sidelites on commodity doors
       If IsFullSideliteWithFixedSizeDecorativeGlass(sourceWindow) Then
         NonCustomSideliteGlassSupplierFiltering(sourceWindow)
         NonCustomSideliteGlassSizeFiltering(sourceWindow)
         NonCustomSideliteGlassNameFiltering(sourceWindow)
         NonCustomSideliteGlassCamingFiltering(sourceWindow)
         NonCustomSideliteGlassEnergyFiltering(sourceWindow)
       Else
         CustomSideLiteGlassSupplierFiltering(sourceWindow)
         CustomSideLiteGlassSizeFilter(sourceWindow)
         CustomSideLiteGlassNameFiltering(sourceWindow)
         CustomSideLiteCamingFiltering(sourceWindow)
         CustomSideliteEnergyFilter(sourceWindow)

       End If

     Else

       ' CLEARVUE filters glass manufacturers directly. Other series run the glass family filter,
       ' plus the fiberglass contemporary manufacturer filter for fiberglass slabs.
       If sourceWindow.SeriesID = SeriesList.CLEARVUE Then
         PanelToSizeFilterGlassManufacturers(sourceWindow, isPanelTransom)
       Else
         GlassFamilyFilter(sourceWindow, isdoor)
         If IsFiberglassSlab(sourceWindow) Then
           PanelToSizeFilterGlassManufacturersFiberContemporary(sourceWindow, isPanelTransom)
         End If

       End If

       ' Read after the manufacturer filters above, because its value chooses between the two
       ' glass chains below.
       Dim glassManufValue As String = PanelToSizeFilterGetGlassManuf(sourceWindow, isPanelTransom)

       If isPanelTransom = True And isCommodityDoor(sourceWindow) = False Then 'Do not add sidelites if the door has sidelites checked - VP-3038
         ' Indexes QuestionGroups and Questions directly without a null check. A missing group or
         ' question raises an exception to the caller.
         Dim UnitTypeValue As String = sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).CurrentAnswerBackendName
         Select Case UnitTypeValue
           Case "PVC Direct Set", "Full Lite", "1/2 Lite", "53", "64", "3/4 Lite"
             CustomSideLiteGlassSupplierFiltering(sourceWindow)
         End Select

       End If

       ' A non-empty manufacturer runs the name, size, caming, energy and quantity filters. An
       ' empty one runs the standard or direct-set chain, followed by the economy slab filter.
       If glassManufValue <> "" Then

         PanelToSizeFilterGlassName(sourceWindow, isPanelTransom)
         PanelToSizeFilterGlassSize(sourceWindow, isPanelTransom)
         PanelToSizeFilterGlassCaming(sourceWindow, isPanelTransom)
         PanelToSizeFilterGlassEnergy(sourceWindow, isPanelTransom)
         PanelToSizeFilterGlassQuantity(sourceWindow, isPanelTransom)
       Else

         ' Non-direct-set units run the standard glazing method, type, strength, size and energy
         ' filters in that order, then quantity.
         If PanelToSizeFilter_isDirectSet(sourceWindow, True) = False Then

           PanelToSizeFilterGlassSTDGlazingMethodv2(sourceWindow, isPanelTransom)

           PanelToSizeFilterGlassSTDGlazingTypev2(sourceWindow, isPanelTransom)

           PanelToSizeFilterGlassSTDGlassStrengthV2(sourceWindow, isPanelTransom)

           PanelToSizeFilterGlassSTDGlassSizeV2(sourceWindow, isPanelTransom)


           PanelToSizeFilterGlassSTDGlassEnergyV2(sourceWindow, isPanelTransom)
           PanelToSizeFilterGlassQuantity(sourceWindow, isPanelTransom)

         Else

           PanelToSizeFilteringDirectSetGlassFamily(sourceWindow, DirectSetFilteringMode.QuickShip, isPanelTransom)
           ' Direct-set units always get the quick-ship glass family filter. The other quick-ship
           ' filters run only when isDirectsetStandardQuickShip holds.
           If isDirectsetStandardQuickShip(sourceWindow) = True Then
             PanelToSizeFilteringDirectSetGlazingMethod(sourceWindow, DirectSetFilteringMode.QuickShip, isPanelTransom)
             PanelToSizeFilteringDirectSetGlassStrength(sourceWindow, DirectSetFilteringMode.QuickShip, isPanelTransom)
             PanelToSizeFilteringDirectSetGlazingType(sourceWindow, DirectSetFilteringMode.QuickShip, isPanelTransom)
             PanelToSizeFilteringDirectSetEnergy(sourceWindow, DirectSetFilteringMode.QuickShip, isPanelTransom)
           End If
         End If
         PanelToSizeFilterSlabsEconomy(sourceWindow, isPanelTransom)
       End If
     End If


     ' Slab and moulding filters run for every series except CLEARVUE, which gets only the general
     ' moulding filter, always with False.
     If sourceWindow.SeriesID <> SeriesList.CLEARVUE Then
       If IsFiberglassSlab(sourceWindow) = True Then
         Unit_FiberGlassManufacturer_Filter(sourceWindow)
         Unit_Mastergrain_Texture_Filter(sourceWindow)
         PanelToSizeFilterFiberglassSlabTextures(sourceWindow, isPanelTransom)
         PanelToSizeFilterFiberglassSlabManufacturer(sourceWindow, isPanelTransom)
       End If
       ' Transoms skip moulding filtering. Other types get it only when they are not economy
       ' doors, with the extra fiberglass moulding filter for fiberglass slabs.
       Select Case sourceWindow.ProductType
         Case ProductTypes.Transom
         Case Else
           If isEconomyDoor(sourceWindow) = False Then
             PanelToSizeFilterGlassMouldingALL(sourceWindow, isPanelTransom)
             If IsFiberglassSlab(sourceWindow) = True Then
               PanelToSizeFilterGlassMoulding(sourceWindow, isPanelTransom)
             End If

           End If
       End Select
       PanelToSizeFilterSlabs(sourceWindow, isPanelTransom)
       PanelToSizeFiltering_CustomSlabMadeToOrder(sourceWindow, isPanelTransom)
     Else
       PanelToSizeFilterGlassMouldingALL(sourceWindow, False)
     End If
   End If



 End Sub

#End Region
End Class
