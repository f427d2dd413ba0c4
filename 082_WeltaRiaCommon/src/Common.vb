
''' <summary>
''' Passes each overridable step (pricing, limitations, drawing, stacking, descriptions, bill of
''' materials, lead times and ratings) to LibraryObject.RunPKLibraryClassFunction with a number, a
''' class name, a method name and an argument array. The instance itself goes in that array, so the
''' called functions work on this object's state. Results come back through the call's return value
''' or, for CalculateDPRatings, through the argument array.
''' </summary>
Public Class Common : Inherits VSACommon

#Region "Library Calls"

       Public Overrides Sub Pricing()
           LibraryObject.RunPKLibraryClassFunction(235, "Pricing", "Pricing", New Object() {Me})
       End Sub

       Public Overrides Sub CalcLimitations()
           If Not IsNothing(LibraryObject) Then
               ' The limitation calculation runs before the stop-type setup, and both are skipped
               ' when LibraryObject is Nothing.
               LibraryObject.RunPKLibraryClassFunction(225, "CalcLimitations", "CalculateLimitations", New Object() {Me})
               LibraryObject.RunPKLibraryClassFunction(225, "CalcLimitations", "SetStopTypes", New Object() {Me})
           End If
       End Sub

       Public Overrides Sub GenerateBOM()
           LibraryObject.RunPKLibraryClassFunction(240, "BillOfMaterials", "GenerateBOM", New Object() {Me})
       End Sub

       Public Overrides Sub DrawMe()
           LibraryObject.RunPKLibraryClassFunction(220, "WindowDrawing", "CommonDrawMe", New Object() {Me})
       End Sub

       Public Overrides Sub DrawMe(ByVal DrawSection As Integer)
           LibraryObject.RunPKLibraryClassFunction(220, "WindowDrawing", "IndexedCommonDrawMe", New Object() {Me, DrawSection})
       End Sub

       Public Overrides Sub DrawMe(ByVal ds As DrawingSection)
           LibraryObject.RunPKLibraryClassFunction(220, "WindowDrawing", "SectionedCommonDrawMe", New Object() {Me, ds})
       End Sub

       Public Overrides Sub StackingScriptBeforeLayout(ByVal Windowset As AWindowset)
           LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "StackingScriptBeforeLayout", New Object() {Me, Windowset})
       End Sub

       Public Overrides Sub StackingScript()
           LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "StackingScript", New Object() {Me})
       End Sub

       Public Overrides Sub AfterConfigurationLoaded()
           LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "AfterConfigurationLoaded", New Object() {Me})
       End Sub

       Public Overrides Sub GenerateDescriptions()
           LibraryObject.RunPKLibraryClassFunction(230, "Description", "GenerateDescriptions", New Object() {Me})
       End Sub

       Public Overrides Sub CreateExtraLines()
           ' The base class's extra lines are created first, then the library adds its own.
           MyBase.CreateExtraLines()
           LibraryObject.RunPKLibraryClassFunction(240, "BillOfMaterials", "CreateExtraLines", New Object() {Me})
       End Sub

       Public Overrides Function GetLeadTime(ByVal BaseLeadTime As Integer) As Integer
           ' The library returns an Object, and CInt turns it into the lead time, so a result that
           ' cannot be converted raises an exception.
           Return CInt(LibraryObject.RunPKLibraryClassFunction(230, "Description", "GetLeadTimeCommon", New Object() {Me, BaseLeadTime}))
       End Function

       Public Overrides Function GetPurchasingLeadTimeLeadTime() As Integer
           Return CInt(LibraryObject.RunPKLibraryClassFunction(230, "Description", "GetPurchasingLeadTimeCommon", New Object() {Me}))
       End Function

   Public Overrides Sub CalculateDPRatings(ByRef DPNegative As Single, ByRef DPPositive As Single)
     ' The Singles are boxed into the array as copies, so any values the library writes land in
     ' args and not in the ByRef parameters.
     Dim args() As Object = {Me, DPNegative, DPPositive}


     LibraryObject.RunPKLibraryClassFunction(230, "Description", "CalculateDPRatings", args)
     ' Indexes 1 and 2 match the order the values were placed in args, and index 0 holds Me.
     DPNegative = Convert.ToSingle(args(1))
     DPPositive = Convert.ToSingle(args(2))
   End Sub

       Public Overrides Sub GeneratePerformanceRatingValues(ByVal Definitions As PerformanceRatingDefinitionList)
           ' In this call the definitions list comes before Me in the argument array.
           LibraryObject.RunPKLibraryClassFunction(230, "Description", "GeneratePerformanceRatingValues", New Object() {Definitions, Me})
       End Sub

#End Region

End Class
