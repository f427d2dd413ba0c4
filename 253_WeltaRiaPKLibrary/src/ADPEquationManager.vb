''' <summary>
''' Creates and solves the equations needed to size parts on the Advanced Drawing Series
''' </summary>
''' <remarks></remarks>
Public Class ADPEquationManager


#Region "Private Members"
    Private widthEquations As List(Of ADPEquation)
    Private heightEquations As List(Of ADPEquation)
    Private parentADP As ASunroomGridManager
    Private myADPs As AAdvacnedDrawingParametric()
    Private library As MIREVELLibrary
#End Region

    ''' <summary>
    ''' Creates equations for width and height of all ADPs that are fixed
    ''' </summary>
    ''' <param name="MyParentADP">The sunroom manager that holds the visible ADP</param>
    ''' <param name="ADPs">The Advanced Drawing Parts</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal MyParentADP As ASunroomGridManager, ByVal ADPs As AAdvacnedDrawingParametric())
        ' By default the overall width and height are not given priority 0.
        Me.New(MyParentADP, ADPs, False)
    End Sub

    ''' <summary>
    ''' Creates equations for width and height of all ADPs that are fixed
    ''' </summary>
    ''' <param name="MyParentADP">The sunroom manager that holds the visible ADP</param>
    ''' <param name="ADPs">The Advanced Drawing Parts</param>
    ''' <param name="bOverallHasPriority">Makes the parts overall height and width equations have priority.  This is for parts that are using overall controled Angular sizing.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal MyParentADP As ASunroomGridManager, ByVal ADPs As AAdvacnedDrawingParametric(), ByVal bOverallHasPriority As Boolean)
        'Create the structures
        widthEquations = New List(Of ADPEquation)
        heightEquations = New List(Of ADPEquation)
        myADPs = ADPs
        parentADP = MyParentADP

        'initial clean up
        widthEquations.Clear()
        heightEquations.Clear()

        Dim ADP, ADPWidth, ADPHeight As AAdvacnedDrawingParametric

        'Get the equations for the width and the height
        For Each ADP In ADPs
            'Check if the ADP is fixed width
            If ADP.IsMeasurementValid(ExtendedMeasurementTypes.Width) AndAlso ADP.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) = MeasurementSizingMethods.Fixed Then
                'Calculate the width
                widthEquations.Add(New ADPEquation(ADP, MyParentADP, GetADPEquationOrder(ADP, ADPEquation.ADPEquationType.Width), ADPEquation.ADPEquationType.Width))
            End If

            'Check if the ADP is fixed height
            If ADP.IsMeasurementValid(ExtendedMeasurementTypes.Height) AndAlso ADP.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) = MeasurementSizingMethods.Fixed Then
                'Calculate the height
                heightEquations.Add(New ADPEquation(ADP, MyParentADP, GetADPEquationOrder(ADP, ADPEquation.ADPEquationType.Height), ADPEquation.ADPEquationType.Height))
            End If
        Next

        'Check if the part is not fixed width.  If the varible bOverallHasPriority is true, the parent is the priority.
        If MyParentADP.IsMeasurementValid(ExtendedMeasurementTypes.Width) Then
            If bOverallHasPriority Then
                ' Priority 0 puts the overall size ahead of any equation with a positive order
                ' number, such as the 20000 default.
                widthEquations.Add(New ADPEquation(MyParentADP, MyParentADP, 0, ADPEquation.ADPEquationType.Width))
            End If
        End If

        'Check if the part is not fixed height.  If the varible bOverallHasPriority is true, the parent is the priority.
        If MyParentADP.IsMeasurementValid(ExtendedMeasurementTypes.Height) Then
            If bOverallHasPriority Then
                heightEquations.Add(New ADPEquation(MyParentADP, MyParentADP, 0, ADPEquation.ADPEquationType.Height))
            End If
        End If

        'If there are no width equations then use the parent part with the lowest order number.
        '   order number is set on this library (Window\WindowsetInitialSetup\GetADPEquationOrder)
        If widthEquations.Count = 0 Then
            If MyParentADP.IsMeasurementValid(ExtendedMeasurementTypes.Width) Then
                ' Used only when no part had a fixed width. The overall size and every child with
                ' a valid width are then added with their library order numbers, fixed or not.
                widthEquations.Add(New ADPEquation(MyParentADP, MyParentADP, GetADPEquationOrder(MyParentADP, ADPEquation.ADPEquationType.Width), ADPEquation.ADPEquationType.Width))
            End If

            'Also add the child parts that have a valid width, with their order numbers.
            For Each ADPWidth In ADPs
                If ADPWidth.IsMeasurementValid(ExtendedMeasurementTypes.Width) Then
                    widthEquations.Add(New ADPEquation(ADPWidth, MyParentADP, GetADPEquationOrder(ADPWidth, ADPEquation.ADPEquationType.Width), ADPEquation.ADPEquationType.Width))
                End If
            Next

        End If

        'If there are no height equations then use the parent part with the lowest order number.
        '   order number is set on this library (Window\WindowsetInitialSetup\GetADPEquationOrder)
        If heightEquations.Count = 0 Then
            If MyParentADP.IsMeasurementValid(ExtendedMeasurementTypes.Height) Then
                heightEquations.Add(New ADPEquation(MyParentADP, MyParentADP, GetADPEquationOrder(MyParentADP, ADPEquation.ADPEquationType.Height), ADPEquation.ADPEquationType.Height))
            End If

            'Also add the child parts that have a valid height, with their order numbers.
            For Each ADPHeight In ADPs
                If ADPHeight.IsMeasurementValid(ExtendedMeasurementTypes.Height) Then
                    heightEquations.Add(New ADPEquation(ADPHeight, MyParentADP, GetADPEquationOrder(ADPHeight, ADPEquation.ADPEquationType.Height), ADPEquation.ADPEquationType.Height))
                End If
            Next

        End If

        'If this is an isosceles trapezoid that started with an even number of grid lines
        'when a grid line is added then the top header needs to be centered with itself.
        'Give the top header a width equal to half the width of the header.  This causes
        'it to be centered with itself.
        If parentADP.Shape = ExtendedShapes.ExtendedIsoscelesTriangle AndAlso parentADP.ColumnDefinitions IsNot Nothing Then
            ' Applies only to an odd column count. The columns to the left of the middle column
            ' are made to total half of what the middle part leaves over.
            Dim columnCount As Integer = parentADP.ColumnCount
            Dim oColPartEquation As GaussianRow
            oColPartEquation = New GaussianRow(columnCount)

            'If the column count is odd
            If (columnCount Mod 2) <> 0 Then
                'All of the columns to the left of the 2 middle ones get 1
                For i As Integer = 0 To Convert.ToInt32((columnCount - 1) / 2.0 - 1)
                    ' Example: 5 columns gives indices 0 and 1, and the middle column is 2. For
                    ' odd counts (columnCount - 1) / 2.0 is whole, so Convert.ToInt32 does no
                    ' rounding.
                    oColPartEquation(i) = 1
                Next

                'Also need to find the width of the part on the left that is touching the middle to
                'subrtact off.
                Dim equationPosition As Integer = Integer.MaxValue
                Dim nADPWidths As Double = 0.0
                For Each widthEquation As ADPEquation In widthEquations
                    'Check if the equation uses the left of the 2 columns with the lowest equation order
                    If widthEquation.Equation.UsedColumnIndices.Contains(Convert.ToInt32((columnCount - 1) / 2.0)) AndAlso IsSolved(widthEquation.Equation) AndAlso widthEquation.EquationPriority < equationPosition Then
                        ' Takes the total of the lowest-priority width equation that is already
                        ' solved and sits only on the middle column. If there is none, it stays 0.
                        nADPWidths = widthEquation.Equation.RowTotal
                        equationPosition = widthEquation.EquationPriority
                    End If
                Next

                'Set the total to be (totalWidth - partsTouching)/ 2
                oColPartEquation(columnCount) = (parentADP.Width - nADPWidths) / 2.0
                ' Example: width 100 with a 20-wide middle part gives left columns totalling 40,
                ' at priority 10.
                widthEquations.Add(New ADPEquation(oColPartEquation, 10, ADPEquation.ADPEquationType.Width))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the order number assigned in the function GetADPEquationOrder of library WindowsetInitialSetup
    ''' </summary>
    ''' <param name="ADP">ADP to get the order from</param>
    ''' <returns>Order Number as integer</returns>
    ''' <remarks></remarks>
    Private Function GetADPEquationOrder(ByVal ADP As AAdvacnedDrawingParametric, ByVal EquationType As ADPEquation.ADPEquationType) As Integer
        'Check if the library has been loaded
        If library Is Nothing Then
            'load the library
            library = FindLibraryObject()
        End If

        'Order number defaults
        Dim nOrderNumber As Integer = 20000

        'Get the equation order number from the window library object.
        If library IsNot Nothing Then
            ' 20000 is passed to the library as the default and is returned unchanged when no
            ' library object is found. A library that is not found is looked up again on every
            ' call, because Nothing is what gets stored.
            nOrderNumber = Convert.ToInt32(library.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "GetADPEquationOrder", New Object() {parentADP, ADP, EquationType, nOrderNumber}))
        End If

        Return nOrderNumber
    End Function

    ''' <summary>
    ''' Finds and returns the library object from the window library
    ''' </summary>
    ''' <returns>Window library object</returns>
    ''' <remarks></remarks>
    Private Function FindLibraryObject() As MIREVELLibrary
        'Check if an ADP is assigned to a windowset
        For Each ADP As AAdvacnedDrawingParametric In myADPs
            ' The first part in the array with any assignment wins. Within a part, the windowset
            ' is checked before the window, and the window before the window group.
            Select Case True
                Case ADP.AssignedWindowset IsNot Nothing
                    Return ADP.AssignedWindowset.LibraryObject
                Case ADP.AssignedWindow IsNot Nothing
                    Return ADP.AssignedWindow.LibraryObject
                Case ADP.AssignedWindowGroup IsNot Nothing AndAlso ADP.AssignedWindowGroup.WindowSets.Count > 0
                    Return ADP.AssignedWindowGroup.WindowSets(0).LibraryObject

            End Select
        Next

        'return nothing if it is not found
        Return Nothing
    End Function

    ''' <summary>
    ''' Sovles equations in the array of GaussianRows
    ''' </summary>
    ''' <param name="priorities">Array of priorites to be solved.</param>
    ''' <param name="eqs">Array of GaussianRows holding the equations</param>
    ''' <param name="sCompareValue">Since the method allows drawings to be sized larger than
    ''' the printed text, you have to be able to compare the total ADPSize equations with the 
    ''' size used on the drawing.</param>
    ''' <returns>Returns a Gaussian Row containing the solution to the equations</returns>
    ''' <remarks></remarks>
    Private Function SolveEquations(ByVal priorities As Integer(), ByVal eqs As GaussianRow(), ByVal sCompareValue As Double) As GaussianRow
        'Create a dictionary to add records to
        Dim orderedEqs As New SortedDictionary(Of Integer, GaussianRow)

        'Variables needed
        Dim i, j As Integer

        'Get how many columns are in the priority array
        Dim nCol As Integer = eqs(0).Length - 1

        'List to hold the base equations
        Dim baseEquations As List(Of GaussianRow)

        'Create the variable to hold the answers
        Dim Ans As New GaussianRow(nCol)

        'Variables for solving equations
        Dim kvp As KeyValuePair(Of Integer, GaussianRow)
        Dim colIndex As Integer
        Dim oldEq As GaussianRow, newEq As GaussianRow()

        'check if the scale number is less than zero. If it is, make every part only one grid interval.
        If sCompareValue <= 0.0 Then
            ' Every column slot is set to -1 and the total slot is left at 0. Because -1 is
            ' non-zero, UnusedColumnCount is 0 for this result.
            For i = 0 To Ans.Length - 2
                Ans(i) = -1
            Next i

            Return Ans
        End If

        'Loop through all of the priorities
        For i = 0 To priorities.Length - 1
            'Check if a part has already taken that priority.  If it has, add 1 to the key number in addition
            'to searching for a perfect match
            While orderedEqs.ContainsKey(priorities(i))
                ' Equal priorities are bumped upward to the next free key, in array order.
                ' Example: 10, 10, 11 become 10, 11, 12. A fixed child at priority 0 keeps 0, and
                ' the overall equation added after it moves to 1. Only this local array changes,
                ' not EquationPriority.
                priorities(i) += 1
            End While

            'Add the value to the sorted list
            orderedEqs.Add(priorities(i), eqs(i))
        Next i

        newEq = Nothing
        oldEq = Nothing
        'Start going through the reordered list from the lowest number to the highest number
        For Each kvp In orderedEqs

            'check if this is the first loop of going through the equations
            If newEq IsNot Nothing Then
                'if it is not the first loop, set the old equation to the new equation and set the oldEq to the current eq.
                oldEq = kvp.Value

                'Check the priority number.  If it is -1 then the equation needs to be ignored
                If oldEq.RowTotal = -1 Then Continue For

                'if the equation is already in the list move on.
                If IsEquationContained(oldEq, newEq, Ans) Then Continue For

                'Check if the old equation tries to use things that have already been solved
                For Each colIndex In oldEq.UsedColumnIndices
                    'If the cloumn has already been solved then subtract the value of the column
                    If Ans(colIndex) <> 0 Then
                        ' oldEq is the same GaussianRow object held by the ADPEquation, so this
                        ' edit and the next one change widthEquations or heightEquations
                        ' themselves. A second SolveWidth or SolveHeight call starts from these
                        ' altered rows.
                        oldEq.RowTotal -= (Ans(colIndex))
                        oldEq(colIndex) = 0
                    End If
                Next colIndex

                'if the old equation doesn't have a value move on
                If oldEq.UsedColumnCount = 0 Then
                    ' GoTo Finish ends the whole priority loop, not just this equation. Any
                    ' equations with a higher priority number are never looked at.
                    GoTo Finish
                End If

                'check if the equation is solved.  If it is set the ANSWER. Else find the new columns to be solved if possible 
                If IsSolved(oldEq) Then
                    ' Columns that were already answered were zeroed just above, so the one
                    ' remaining 1 is an unanswered column.
                    Ans(oldEq.UsedColumnIndices(0)) = oldEq.RowTotal

                    'check if this solves a multi column part, subtract off the total size of the solved part
                    For i = 0 To newEq.Length - 1
                        If newEq(i).ContainsRow(oldEq) Then
                            ' Example: base {1,1,1 | 100} minus solved {0,1,0 | 40} gives {1,0,1 |
                            ' 60}.
                            newEq(i) = newEq(i) - oldEq
                        End If
                    Next i
                Else
                    'Loop through the new equations, subtract them from the old equations and check if they are solved until an equation
                    '   that can be solved is found
                    Dim tempEq As GaussianRow = Nothing
                    Dim addToEqArray As Boolean = True
                    Dim bExistingException As Boolean = False
                    Dim existingIndex As Integer
                    Dim eqIndex As Integer

                    For eqIndex = 0 To newEq.Length - 1
                        If newEq(eqIndex).ContainsRow(oldEq) Then
                            ' Removes the smaller row from a base row that contains it. Example:
                            ' {1,1,1 | 100} - {0,1,1 | 70} = {1,0,0 | 30}, which solves column 0.
                            tempEq = newEq(eqIndex) - oldEq

                            'Check if the subtracted equation is one that needs to be solved
                            If IsValidSunroomEquation(tempEq) = False Then Continue For

                            If IsSolved(tempEq) Then
                                'Check if the equation is already solved
                                'If it is then do nothing
                                existingIndex = tempEq.UsedColumnIndices(0)
                                ' Only an unanswered column takes the remainder. The base row is
                                ' then replaced by oldEq, which still holds the rest of the
                                ' information.
                                If Ans(existingIndex) = 0 Then
                                    Ans(existingIndex) = tempEq.RowTotal

                                    'replace the equation in the array with the old equation. 
                                    '   this puts the old equation in the list so it is possible 
                                    '   to solve other parts with a lower priority number faster
                                    newEq(eqIndex) = oldEq

                                    'the equation already exists in the array
                                    addToEqArray = False
                                ElseIf Math.Abs(Ans(existingIndex) - tempEq.RowTotal) < 0.001 Then
                                    'if the total width of the newEq and subtracted equations match then use the larger equation
                                    'since it already exists, replace it with the smaller equation
                                    newEq(eqIndex) = oldEq

                                    'the equation already exists in the array
                                    addToEqArray = False
                                Else
                                    'The equation is already solved, and since the total width equation does not match the subtracted one
                                    '   there is an error in the data.
                                    bExistingException = True
                                    ' The remainder differs from an earlier answer by 0.001 or
                                    ' more. Solving stops here and the rest is left to the base
                                    ' reduction after Finish.
                                    Exit For ' go to the append ans sections
                                End If
                            Else
                                ' The unsolved remainder replaces the base row, so later equations
                                ' are compared against the smaller row.
                                newEq(eqIndex) = tempEq

                            End If

                        End If
                    Next eqIndex

                    'if this new equation causes conflicting answer go to the finish section
                    'this is more a catch all section since you can only get to this point
                    'if it is tried to be solved using the base equation.  The base equations
                    'are the parent equations if it is just a grid line unassign.
                    If bExistingException Then GoTo Finish

                    'If the temp equation has already been solved then do not add the old equation
                    If addToEqArray Then
                        'add the new equation to the new equation list
                        Dim newEqLength As Integer = newEq.Length
                        ' oldEq becomes an extra base row only when it did not replace one above.
                        ' This includes the case where no base row contains it.
                        ReDim Preserve newEq(newEqLength)
                        newEq(newEqLength) = oldEq
                    End If

                End If
            Else
                'this is the first loop set the newEq to the first value
                ReDim newEq(0)
                ' CleanUpBaseEquations sets newEq to Nothing once every base row is solved. So
                ' this branch runs for the lowest-priority equation and again for the next
                ' equation after such a cleanup, which starts a fresh base list.
                newEq(0) = kvp.Value
            End If

            'check if all of the answer array is found by checking if the answer array has no unused elements
            If Ans.UnusedColumnCount = 0 Then GoTo Finish

            CleanUpBaseEquations(newEq, Ans)
        Next kvp


Finish:
        'Check if all of the answers are found
        If Ans.UnusedColumnCount = 0 Then
            ' A column counts as answered when its value is non-zero. An answer of exactly 0
            ' cannot be told apart from an unsolved column, and unsolved columns stay 0 in the
            ' returned row.
            Return Ans
        End If

        baseEquations = New List(Of GaussianRow)
        'Check if the answers were not all found
        'Create base equations
        'Have to loop until the matrix is reduced to a base equation
        Dim baseArrayLength As Integer = 0
        ' newEq is Nothing when cleanup removed every base row. The partial answer is then
        ' returned as it is.
        If newEq IsNot Nothing Then
            baseArrayLength = newEq.Length
        End If
        While baseArrayLength <> 0
            'set the equality to have an equal value in every Used column index of the equations looked at
            Dim eqEquality As New GaussianRow(nCol)
            For Each oldEq In newEq
                For Each colIndex In oldEq.UsedColumnIndices
                    If eqEquality(colIndex) = 0 Then
                        eqEquality(colIndex) = 1
                    End If
                Next colIndex
            Next oldEq


            'Create base equations
            Select Case True
                Case eqEquality.UsedColumnIndices.Count = newEq.Length
                    'reduction is good.  I have a base case.
                    Exit While

                Case eqEquality.UsedColumnIndices.Count > newEq.Length
                    'reduction is not good.  I have more solved equations than base equations. 
                    'I have to sort the arrays to get the reduction and then try again

                    'the math probably can be made simpler, but this is more clear
                    Dim smallestEq As GaussianRow = newEq(0)
                    ' Picks the base row with the fewest columns. On a tie the first one wins.
                    For Each oldEq In newEq
                        If oldEq.UsedColumnIndices.Count < smallestEq.UsedColumnIndices.Count Then
                            smallestEq = oldEq
                        End If
                    Next oldEq

                    ' The total is shared evenly across the row's columns. Example: a total of 90
                    ' over 3 columns gives 30 for each.
                    Dim colCoefficient As Double = smallestEq.RowTotal / smallestEq.UsedColumnCount

                    For Each colIndex In smallestEq.UsedColumnIndices
                        Ans(colIndex) = colCoefficient
                    Next colIndex

                    For Each oldEq In newEq
                        For Each j In smallestEq.UsedColumnIndices
                            ' Every base row that uses those columns loses the share. The chosen
                            ' row itself ends with no columns and a total near 0, which
                            ' CleanUpBaseEquations then removes.
                            If oldEq(j) = 1 Then
                                oldEq(j) = 0
                                oldEq.RowTotal -= colCoefficient
                            End If
                        Next j
                    Next oldEq

                    CleanUpBaseEquations(newEq, Ans)

                Case eqEquality.UsedColumnIndices.Count < newEq.Length
                    'reduction is not good.  I have more base equations than solved ones.
                    'I probably should increase the priority number.
                    Exit While
            End Select

            If newEq Is Nothing Then
                baseArrayLength = 0
            Else
                baseArrayLength = newEq.Length
            End If
        End While

        Return Ans

    End Function

    ''' <summary>
    ''' Returns a GaussianRow representing the full width equation
    ''' </summary>
    ''' <returns>GaussianRow representation of the width equation</returns>
    ''' <remarks></remarks>
    Public Function SolveWidth() As GaussianRow
        If widthEquations.Count = 0 Then
            ' With no equations, a zero-filled row is returned, which means every column is
            ' unanswered.
            Return New GaussianRow(parentADP.ColumnCount)
        End If

        Dim priorities(widthEquations.Count - 1) As Integer
        Dim eqs(widthEquations.Count - 1) As GaussianRow

        Dim i As Integer

        For i = 0 To widthEquations.Count - 1
            priorities(i) = widthEquations(i).EquationPriority
            eqs(i) = widthEquations(i).Equation
        Next i

        ' eqs holds references to the stored rows, which SolveEquations edits in place.
        Return SolveEquations(priorities, eqs, parentADP.Width)
    End Function

    ''' <summary>
    ''' Returns a GaussianRow representing the full height equation
    ''' </summary>
    ''' <returns>GaussianRow representation of the height equation</returns>
    ''' <remarks></remarks>
    Public Function SolveHeight() As GaussianRow
        If heightEquations.Count = 0 Then
            Return New GaussianRow(parentADP.RowCount)
        End If

        Dim priorities(heightEquations.Count - 1) As Integer
        Dim eqs(heightEquations.Count - 1) As GaussianRow

        Dim i As Integer

        For i = 0 To heightEquations.Count - 1
            priorities(i) = heightEquations(i).EquationPriority
            eqs(i) = heightEquations(i).Equation
        Next i

        Return SolveEquations(priorities, eqs, parentADP.Height)
    End Function

    ''' <summary>
    ''' Checks if the equation is solved
    ''' </summary>
    ''' <param name="eq">Equation to evaluate</param>
    ''' <returns>True if solved, False if not</returns>
    ''' <remarks></remarks>
    Private Function IsSolved(ByVal eq As GaussianRow) As Boolean
        If eq Is Nothing Then Return False

        ' Solved means exactly one coefficient equal to 1. Other non-zero coefficients such as -1
        ' are ignored by UsedColumnIndices.
        If eq.UsedColumnIndices.Count = 1 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Returns true if the equation has all of the values in the GaussianRow equation as 1 or
    ''' 0 except for the last index which is the total width.  It also will not be valid if the
    ''' GaussianRow has a negative total, or a total of 0, or if it has no row numbers.
    ''' </summary>
    ''' <param name="eq">Equation to evaluate</param>
    ''' <returns>True if good, False if bad.</returns>
    ''' <remarks></remarks>
    Private Function IsValidSunroomEquation(ByVal eq As GaussianRow) As Boolean
        If eq Is Nothing Then Return False

        For i As Integer = 0 To eq.Length - 2
            ' Subtraction can leave -1 coefficients when the smaller row is not a true subset.
            ' Such rows are rejected here.
            If eq(i) <> 0 AndAlso eq(i) <> 1 Then Return False
        Next

        ' A total of -1 marks an equation to ignore, 0 means nothing remains to size, and other
        ' negative totals cannot be sized.
        If eq.RowTotal <= 0 Then Return False

        ' A positive total with no columns cannot be placed anywhere.
        If eq.RowTotal > 0 AndAlso eq.UsedColumnIndices.Count = 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Returns true if the GaussianRow is contained in the array passed in.
    ''' </summary>
    ''' <param name="eq">GaussianRow to check</param>
    ''' <param name="oCompareEqs">Array of GaussianRows to compare with.</param>
    ''' <param name="solvedEQ">Solved Equations</param>
    ''' <returns>True if contained.  False if not.</returns>
    ''' <remarks></remarks>
    Private Function IsEquationContained(ByVal eq As GaussianRow, ByVal oCompareEqs As GaussianRow(), ByVal solvedEQ As GaussianRow) As Boolean
        'check if the value passed in is good. If not return false.
        If eq Is Nothing OrElse oCompareEqs Is Nothing OrElse oCompareEqs.Length = 0 Then Return False

        'check if the equation is already solved
        Dim nTotal As Double = 0.0
        For Each nCol As Integer In eq.UsedColumnIndices
            nTotal += solvedEQ(nCol)
        Next
        ' The equation adds nothing if its columns' current answers already sum to its total. With
        ' no answered columns the sum is 0.
        If Math.Abs(eq.RowTotal - nTotal) < 0.001 Then Return True

        Dim index As Integer
        Dim tempEq As GaussianRow
        'Check if the equation is contained in the array by adding the sub gaussian rows together
        For Each compareEq As GaussianRow In oCompareEqs
            nTotal = 0.0
            tempEq = eq
            ' The difference is taken in whichever direction is a subset. For unrelated rows
            ' tempEq stays eq. Equal rows with totals within 0.001 count as contained.
            If eq.ContainsRow(compareEq) Then
                tempEq = eq - compareEq
            ElseIf compareEq.ContainsRow(eq) Then
                tempEq = compareEq - eq
            End If

            For Each index In tempEq.UsedColumnIndices
                nTotal += solvedEQ(index)
            Next

            If Math.Abs(tempEq.RowTotal - nTotal) < 0.001 Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' This takes the input array and puts all of the unsolved second level or higher 
    ''' equations back on the array of base equations.  If it is unsolved, and ther is
    ''' already only base equations, it makes it so you can get to a solve with an 
    ''' unsolved case in the base equations.
    ''' </summary>
    ''' <param name="oBaseEquations">Here, a base equation is one equation that is a parents equation as found by the parent Sunroom manager.  It is also an equation that replaces an equation (either a parent of a child) that has a lower priority number, but has been solved.</param>
    ''' <remarks></remarks>
    Private Sub CleanUpBaseEquations(ByRef oBaseEquations As GaussianRow(), ByRef ReturnValue As GaussianRow)
        'If there is no input array then return no base equations
        If oBaseEquations Is Nothing Then
            Exit Sub
        End If

        Dim baseEquation As GaussianRow
        Dim arEqs_ As New List(Of GaussianRow)
        Dim bIsArray As Boolean
        Dim tempTotal As Double
        Dim col As Integer

        For i As Integer = 0 To oBaseEquations.Length - 1
            If IsSolved(oBaseEquations(i)) Then
                arEqs_.Add(oBaseEquations(i))
                ' Writes the total even if the column already has an answer, replacing it.
                ReturnValue(oBaseEquations(i).UsedColumnIndices(0)) = oBaseEquations(i).RowTotal
            Else
                tempTotal = 0.0
                bIsArray = True
                For Each col In oBaseEquations(i).UsedColumnIndices
                    tempTotal += ReturnValue(col)
                    ' A column with a zero answer counts as unanswered, so a row touching it stays
                    ' in the base list.
                    If ReturnValue(col) = 0 Then
                        bIsArray = False
                        Exit For
                    End If
                Next
                ' Rows whose columns are all answered and whose answers add up to the row total
                ' (within 0.001) are dropped.
                If bIsArray AndAlso Math.Abs(tempTotal - oBaseEquations(i).RowTotal) < 0.001 Then
                    arEqs_.Add(oBaseEquations(i))
                End If
            End If

        Next i

        'Put all of the equations that were added to the ReturnValue array above
        'back on the array of base equations
        Dim baseArray As GaussianRow() = Nothing

        Dim nLength As Integer

        For Each baseEquation In oBaseEquations
            ' GaussianRow does not override Equals, so this is a reference check, not a value
            ' check.
            If Not arEqs_.Contains(baseEquation) Then
                nLength = 0
                If baseArray IsNot Nothing Then
                    nLength = baseArray.Length
                End If

                ' If every row was dropped, the caller gets Nothing rather than an empty array.
                ReDim Preserve baseArray(nLength)
                baseArray(nLength) = baseEquation
            End If
        Next baseEquation


        'return the array of base equations
        oBaseEquations = baseArray

    End Sub


End Class

#Region "Equation Class"

''' <summary>
''' Represents an equation for the ADP and the priority associated with it.
''' </summary>
''' <remarks></remarks>
Public Class ADPEquation
#Region "Private Members"
    Private eq As GaussianRow
    Private myADP As AAdvacnedDrawingParametric
    Private parentADP As ASunroomGridManager
    Private eqType As ADPEquationType
    ''' <summary>
    ''' The constructor without a priority leaves Integer.MinValue, which sorts ahead of every other
    ''' equation.
    ''' </summary>
    Private priority As Integer = Integer.MinValue
#End Region

#Region "Inherited Classes from PK.Interface"
    Public Enum ADPEquationType As Integer
        Width = 0
        Height = 1
    End Enum
#End Region

    ''' <summary>
    ''' Creates an equation for the part passed in.
    ''' </summary>
    ''' <param name="ADP">ADP to create equation for</param>
    ''' <param name="MyParentADP">Sunroom manager for the ADP that is visible.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ADP As AAdvacnedDrawingParametric, ByVal MyParentADP As ASunroomGridManager, ByVal EquationType As ADPEquationType)
        myADP = ADP
        parentADP = MyParentADP
        eqType = EquationType

        'Create the equation
        CreateEquation()
    End Sub

    ''' <summary>
    ''' Creates an equation and the Priority for the part passed in.
    ''' </summary>
    ''' <param name="ADP">ADP to create equation for</param>
    ''' <param name="MyParentADP">Sunroom manager for the ADP that is visible.</param>
    ''' <param name="ADPPriority">Priority for the ADP Order is top to bottom and left to right.  This number is never changed by scale and will ensure that the parts fill from top to bottom and left to right</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ADP As AAdvacnedDrawingParametric, ByVal MyParentADP As ASunroomGridManager, ByVal ADPPriority As Integer, ByVal EquationType As ADPEquationType)
        'Need to call the other overloaded new function
        Me.New(ADP, MyParentADP, EquationType)

        'set the priority
        priority = ADPPriority
    End Sub

    ''' <summary>
    ''' Sets the values of the GaussianRow equation to the value passed in
    ''' </summary>
    ''' <param name="equation">GaussianRow to set</param>
    ''' <param name="ADPPriority">Priority of the equation.  Number is never changed by scale and will ensure that the parts fill from top to bottom and left to right</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal equation As GaussianRow, ByVal ADPPriority As Integer, ByVal EquationType As ADPEquationType)
        ' This constructor keeps the row as passed in. myADP and parentADP stay Nothing and
        ' CreateEquation is not run.
        eq = equation

        priority = ADPPriority

        eqType = EquationType
    End Sub

    ''' <summary>
    ''' Creates the equation for the passed in part and returns it.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateEquation()

        'Get the position of the ADP from the parent sunroom manager
        Dim arADPPosition As List(Of ADPGridPosition) = parentADP.GetADPPosition(myADP)

        'Variables need to be set
        Dim nMin, nMax, colIndex, i, nValue As Integer
        Dim gridPosition As ADPGridPosition

        'Create the gaussian row
        If eqType = ADPEquationType.Width Then
            eq = New GaussianRow(parentADP.ColumnCount)
        End If

        If eqType = ADPEquationType.Height Then
            eq = New GaussianRow(parentADP.RowCount)

        End If


        'Set the initialize the eq to 0
        nValue = 0

        'If the part is the sunroom manager then set the value to 1 all of the time
        If myADP.Equals(parentADP) Then
            ' The overall part gets 1 in every column. The fill loop also writes the total slot,
            ' which is overwritten below.
            nValue = 1
        End If

        'Set the eqValue instance to be equal to these values
        For i = 0 To eq.Length - 1
            eq(i) = nValue
        Next

        ' If the part has no grid positions, nMin stays above nMax and no column is set.
        nMin = Integer.MaxValue
        nMax = Integer.MinValue

        'Loop through the array to create the equations
        For Each gridPosition In arADPPosition
            If eqType = ADPEquationType.Width Then
                'Set the minimum if needed
                If gridPosition.Column < nMin Then
                    nMin = gridPosition.Column
                End If

                If gridPosition.Column > nMax Then
                    nMax = gridPosition.Column
                End If
            End If

            If eqType = ADPEquationType.Height Then
                'Set the minimum if needed
                If gridPosition.Row < nMin Then
                    nMin = gridPosition.Row
                End If

                If gridPosition.Row > nMax Then
                    nMax = gridPosition.Row
                End If
            End If
        Next gridPosition

        'Add the on position info
        For colIndex = nMin To nMax
            ' Every column between the outermost positions is set, including gaps. Example: a part
            ' at columns 1 and 3 of 4 gives {0,1,1,1 | width}.
            eq(colIndex) = 1
        Next colIndex

        'Add the width value
        If eqType = ADPEquationType.Width Then
            eq(parentADP.ColumnCount) = myADP.Width
        End If

        If eqType = ADPEquationType.Height Then
            eq(parentADP.RowCount) = myADP.Height

        End If
    End Sub

    ''' <summary>
    ''' Returns the GaussianRow that represents this equation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Equation() As GaussianRow
        Get
            Return eq
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the equation's priority.  The priority with the smallest number is solved first
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EquationPriority() As Integer
        Get
            Return priority
        End Get
        Set(ByVal value As Integer)
            priority = value
        End Set
    End Property

    ''' <summary>
    ''' Retrieves the equation type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EquationType() As ADPEquationType
        Get
            Return eqType
        End Get
    End Property
End Class

#End Region

#Region "GaussianRow"

''' <summary>
''' Represents a list of numbers for solving equations. Some are coefficients, one is the total.
''' </summary>
''' <remarks></remarks>
Public Class GaussianRow

#Region "Private Members"
    Private N As Integer
    Public val() As Double
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Creates an instace of a Gaussian row
    ''' </summary>
    ''' <param name="nCol">Number of columns</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal nCol As Integer)
        N = nCol
        ' ReDim val(N) makes N + 1 slots; slot N holds the row total.
        ReDim val(N)
    End Sub

    ''' <summary>
    ''' Checks if this gaussian row is contained in the other.
    ''' </summary>
    ''' <param name="compareRow">GaussianRow to check if it is contained in this row.</param>
    ''' <returns>True if this GaussianRow is the full subset of another row based on the 1 values.</returns>
    ''' <remarks></remarks>
    Public Function ContainsRow(ByVal compareRow As GaussianRow) As Boolean
        If compareRow Is Nothing Then Return False
        Dim i As Integer

        For Each i In compareRow.UsedColumnIndices
            If Me(i) <> 1 Then
                Return False
            End If
        Next i

        Return True
    End Function

    ''' <summary>
    ''' Does subtraction with two GaussianRows
    ''' </summary>
    ''' <param name="P">First GaussianRow</param>
    ''' <param name="Q">GaussianRows being subtracted from the first</param>
    ''' <returns>New GaussianRow equal to the end result.</returns>
    ''' <remarks></remarks>
    Public Shared Operator -(ByVal P As GaussianRow, ByVal Q As GaussianRow) As GaussianRow
        If P.Length = Q.Length Then
            ' Only rows of equal length are combined, and the totals are subtracted too. On a
            ' length mismatch the result is Nothing.
            Dim temp As New GaussianRow(P.Length - 1)
            Dim i As Integer
            For i = 0 To P.Length - 1
                temp(i) = P(i) - Q(i)
            Next

            Return temp
        End If

        Return Nothing
    End Operator

    ''' <summary>
    ''' Does addition with two GaussianRows
    ''' </summary>
    ''' <param name="P">First GaussianRow</param>
    ''' <param name="Q">GaussianRows being added to the first</param>
    ''' <returns>New GaussianRow equal to the end result.</returns>
    ''' <remarks></remarks>
    Public Shared Operator +(ByVal P As GaussianRow, ByVal Q As GaussianRow) As GaussianRow
        If P.Length = Q.Length Then
            Dim temp As New GaussianRow(P.Length - 1)
            Dim i As Integer
            For i = 0 To P.Length - 1
                temp(i) = P(i) + Q(i)
            Next

            Return temp
        End If

        Return Nothing
    End Operator

#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the value in the passed in column
    ''' </summary>
    ''' <param name="nCol">Column Number</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Property Value(ByVal nCol As Integer) As Double
        Get
            Return val(nCol)
        End Get

        Set(ByVal value As Double)
            val(nCol) = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the number of columns in the row.  Does not include row total.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Length() As Integer
        Get
            ' Length counts the total slot as well, so it is the column count plus one.
            Return N + 1
        End Get
    End Property

    ''' <summary>
    ''' Gets the sum of the coefficients in the row.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CoefficientSum() As Double
        Get
            Dim sum As Double = 0
            Dim i As Integer

            For i = 0 To N - 1
                sum += val(i)
            Next

            Return sum
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the RowTotal
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RowTotal() As Double
        Get
            Return val(N)
        End Get

        Set(ByVal value As Double)
            val(N) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the number of columns that are being used in the Gaussian Rows
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UsedColumnCount() As Integer
        Get
            Dim count As Integer = 0
            Dim i As Integer
            For i = 0 To N - 1
                ' Any non-zero value counts here, including -1 and negative values.
                ' UsedColumnIndices counts only values equal to 1, so the two can differ after
                ' subtraction.
                If val(i) <> 0 Then
                    count += 1
                End If
            Next

            Return count
        End Get
    End Property

    ''' <summary>
    ''' Returns the number of columns that are being not used in the Gaussian Rows
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UnusedColumnCount() As Integer
        Get
            Return N - UsedColumnCount
        End Get
    End Property

    ''' <summary>
    ''' Gets the column indices that are used in the Gaussian row.  This is an SafeArray.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UsedColumnIndices() As List(Of Integer)
        Get
            Dim ArList As New List(Of Integer)
            For i As Integer = 0 To N - 1
                ' Only coefficients exactly equal to 1 are reported as used.
                If Me(i) = 1 Then ArList.Add(i)
            Next
            Return ArList
        End Get
    End Property
#End Region

End Class
#End Region
