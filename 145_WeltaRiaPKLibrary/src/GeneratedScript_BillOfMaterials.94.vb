' Decides whether a part may stay in an assembly's bill of materials, using eight private
' functions that follow the same pattern. Each function wraps the source window in its own
' WindowInfo_WNPE view. It then tests that view's series ID and question answers against fixed
' rules. Every rule that fires sets the result to False and writes a Filtered history entry for
' the part, tagged with that rule's number. The rules inside a function are checked one after
' another with no early exit, so a single call can log several entries. Different functions share
' no state.
Option Strict Off
Option Explicit On

Imports WeltaRia.CurrentProject
Imports System.Math
Imports ZALDETIA.DataObjects
Imports ZALDETIA.Services
Imports System.TimeSpan


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the part unless a lock-type rule or one of three assembly-specific panel rules fires.
    ''' All four If blocks run on every call, so one part can be logged as filtered up to four
    ''' times, once per rule ID.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case511(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        ' The result only ever moves from True to False and never back, so the returned value is
        ' True only when no rule fired.
        Dim isValid As Boolean = True
        Dim win As AWindow = SourceWindow


        ' The With block builds a fresh WindowInfo_WNPE511 view for each call, and every dotted
        ' member below reads from that view.
        With New WindowInfo_WNPE511(win)
            ' This rule ignores AssemblyID. Any lock answer other than this exact text filters the
            ' part, including an empty answer. The doubled quotes put a literal quote character
            ' into the string being compared.
            If (Not (.QV2_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate")) Then
                isValid = False
                ' The log call receives the rule ID, the already-cleared flag, the assembly and
                ' part IDs, and -1 in the two other ID positions. It also receives the action
                ' Filtered and the target Part, which is the same shape used by every rule in this
                ' class.
                AddHistoryLogEntryFilterRule(69665, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
            ' The two bracketed halves differ only in the assembly number, so this means
            ' AssemblyID is 132 or 171 and the answer is neither center-panel option. For example,
            ' assembly 171 with "Left Operating No Screen" is filtered, while assembly 130 can
            ' never trigger this rule.
            If (AssemblyID = 132 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") OrElse _
               (AssemblyID = 171 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69672, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
            ' Assemblies 130 and 169 need one of six left-side or combined answers. For example,
            ' assembly 169 with "Right Operating No Screen" is filtered, while "Left & Right
            ' Operating Panels" is kept.
            If (AssemblyID = 130 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse _
               (AssemblyID = 169 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69673, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
            ' This mirrors the previous rule for assemblies 131 and 170 with right-side answers.
            ' The two "Left & Right" answers appear in both lists, so they pass both rules.
            If (AssemblyID = 131 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse _
               (AssemblyID = 170 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen" AndAlso _
                .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69674, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
        End With

        ' This is False if any of the rules above fired, and True otherwise.
        Return isValid

    End Function

    ''' <summary>
    ''' The outcome depends only on the view's series ID. AssemblyID and all answers are ignored, so
    ''' every part passed in for a filtered series is removed.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case400(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim isValid As Boolean = True
        Dim win As AWindow = SourceWindow


        With New WindowInfo_WNPE400(win)

            ' Series 21 through 24 are filtered. Series 20 or 25, for example, is kept with no log
            ' entry.
            If .iSeriesID = 21 OrElse _
                .iSeriesID = 22 OrElse _
                    .iSeriesID = 23 OrElse _
                        .iSeriesID = 24 _
                            Then
                isValid = False
                AddHistoryLogEntryFilterRule(88457, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If

        End With

        Return isValid

    End Function

    ''' <summary>
    ''' This applies the same three assembly-specific panel rules as the 511 case, but reads the
    ''' answer from a QV2 member of the WNPE499 view. It adds two lock-type rules that apply to
    ''' every assembly.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case499(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim isValid As Boolean = True
        Dim win As AWindow = SourceWindow


        With New WindowInfo_WNPE499(win)
            ' This is true only for assemblies 132 and 171 when the answer is neither center-panel
            ' option. It uses the same logic as the 511 version with a different rule ID.
            If (AssemblyID = 132 AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") OrElse _
               (AssemblyID = 171 AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69486, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
            If (AssemblyID = 130 AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse _
               (AssemblyID = 169 AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69490, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
            If (AssemblyID = 131 AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse _
               (AssemblyID = 170 AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen" AndAlso _
                .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69526, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
            ' Either mortise answer filters the part, whatever the assembly. When this fires along
            ' with a panel rule, the part gets two log entries.
            If .QV4_Hardware_LockTypeAnswer = "Mortise One Point" OrElse _
                    .QV4_Hardware_LockTypeAnswer = "Mortise Two Point" _
                        Then
                isValid = False
                AddHistoryLogEntryFilterRule(69678, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
            ' All three answers must match together. For example, "Panel Only" with lock "None"
            ' but an options answer of "No" leaves the part kept.
            If .QV5_UnitType_UnitTypeAnswer = "Panel Only" AndAlso .QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV4_Hardware_LockTypeAnswer = "None" Then
                isValid = False
                AddHistoryLogEntryFilterRule(72171, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
        End With

        Return isValid

    End Function

    ''' <summary>
    ''' All conditions are ORed into one rule, so at most one entry, rule 69518, is logged however
    ''' many clauses hold.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case504(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim isValid As Boolean = True
        Dim win As AWindow = SourceWindow


        With New WindowInfo_WNPE504(win)
            ' Series 6 and 18 are filtered unconditionally, and "Knocked Down" filters any series.
            ' Series 5 and 21 pass only with the "Renaissance" handle, and series 23 and 24 are
            ' filtered only under "Nuance" branding. For example, series 24 with other branding,
            ' not knocked down, is kept.
            If (.iSeriesID = 5 AndAlso .QV2_Screen_ScreenHandleModelAnswer <> "Renaissance") OrElse _
               (.iSeriesID = 21 AndAlso .QV2_Screen_ScreenHandleModelAnswer <> "Renaissance") OrElse _
               (.iSeriesID = 6) OrElse _
               (.iSeriesID = 18) OrElse _
               (.QV4_UnitType_AssemblyAnswer = "Knocked Down") OrElse _
               (.iSeriesID = 24 AndAlso .QV5_UnitType_ProductBrandingAnswer = "Nuance") OrElse _
               (.iSeriesID = 23 AndAlso .QV5_UnitType_ProductBrandingAnswer = "Nuance") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69518, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
        End With

        Return isValid

    End Function

    ''' <summary>
    ''' The condition is identical to the 504 case. It differs only in reading a WNPE503 view and
    ''' logging rule 69519.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case503(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim isValid As Boolean = True
        Dim win As AWindow = SourceWindow


        With New WindowInfo_WNPE503(win)
            ' Short-circuit OrElse stops at the first true clause. The order does not change the
            ' result, only which members get read.
            If (.iSeriesID = 5 AndAlso .QV2_Screen_ScreenHandleModelAnswer <> "Renaissance") OrElse _
               (.iSeriesID = 21 AndAlso .QV2_Screen_ScreenHandleModelAnswer <> "Renaissance") OrElse _
               (.iSeriesID = 6) OrElse _
               (.iSeriesID = 18) OrElse _
               (.QV4_UnitType_AssemblyAnswer = "Knocked Down") OrElse _
               (.iSeriesID = 24 AndAlso .QV5_UnitType_ProductBrandingAnswer = "Nuance") OrElse _
               (.iSeriesID = 23 AndAlso .QV5_UnitType_ProductBrandingAnswer = "Nuance") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69519, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
        End With

        Return isValid

    End Function

    ''' <summary>
    ''' This matches the 504 and 503 conditions without the two "Nuance" clauses. So series 23 or 24
    ''' under "Nuance" branding is kept here unless it is "Knocked Down".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case505(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim isValid As Boolean = True
        Dim win As AWindow = SourceWindow


        With New WindowInfo_WNPE505(win)
            ' Series 5 with the "Renaissance" handle passes, while series 5 with any other handle
            ' is filtered.
            If (.iSeriesID = 5 AndAlso .QV2_Screen_ScreenHandleModelAnswer <> "Renaissance") OrElse _
               (.iSeriesID = 21 AndAlso .QV2_Screen_ScreenHandleModelAnswer <> "Renaissance") OrElse _
               (.iSeriesID = 6) OrElse _
               (.iSeriesID = 18) OrElse _
               (.QV4_UnitType_AssemblyAnswer = "Knocked Down") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69542, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
        End With

        Return isValid

    End Function

    ''' <summary>
    ''' The condition is the same as the 505 case. It differs only in using a WNPE506 view and
    ''' logging rule 69543.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case506(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim isValid As Boolean = True
        Dim win As AWindow = SourceWindow


        With New WindowInfo_WNPE506(win)
            ' Any series not named here passes, unless the assembly answer is "Knocked Down".
            If (.iSeriesID = 5 AndAlso .QV2_Screen_ScreenHandleModelAnswer <> "Renaissance") OrElse _
               (.iSeriesID = 21 AndAlso .QV2_Screen_ScreenHandleModelAnswer <> "Renaissance") OrElse _
               (.iSeriesID = 6) OrElse _
               (.iSeriesID = 18) OrElse _
               (.QV4_UnitType_AssemblyAnswer = "Knocked Down") Then
                isValid = False
                AddHistoryLogEntryFilterRule(69543, isValid, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
            End If
        End With

        ' This is True unless the single combined rule fired.
        Return isValid

    End Function

End Class
