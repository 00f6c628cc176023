' Detects whether flat-percentage price modifiers, through their comma-separated base-price ID
' lists, lead back to a given modifier. The class holds the selected modifiers, and
' CircularReferenceExists walks from one modifier through each ID in those lists, depth first. The
' walk stops at the first match or once the depth limit is passed.
Imports DalraBex.Framework.CompilerExtensions

Public Class PriceSetCircularReference
    Public ReadOnly Property PriceSetSelectedModifiers As List(Of AccessorialItem)

#Region "Constructor"
    Public Sub New(priceSetSelectedModifiers As List(Of AccessorialItem))
        Me._PriceSetSelectedModifiers = priceSetSelectedModifiers
    End Sub
#End Region

    ''' <summary>
    ''' With CircularReferenceFound True, PriceModifier1 is the modifier being checked and
    ''' PriceModifier2 is the modifier whose base list names it; both stay Nothing when the depth
    ''' limit ends the walk.
    ''' </summary>
    Public Class CircularReferenceResult
        Public Property CircularReferenceFound As Boolean = False
        Public Property PriceModifier1 As AccessorialItem
        Public Property PriceModifier2 As AccessorialItem
    End Class

    ''' <summary>
    ''' recurrsiveLevel is the ID of the modifier examined on this call. Only FlatPercentage
    ''' modifiers other than currentModifierID are followed; any other modifier, or an ID not in the
    ''' list, yields a not-found result.
    ''' </summary>
    Public Function CircularReferenceExists(currentModifierID As Guid, modifierIDToLink As Guid, recurrsiveLevel As Guid, Optional recurrsionCount As Integer = 0) As CircularReferenceResult
        ' Calls with counts 0 through 20 are examined, and the next call returns found, so a chain
        ' that is too deep counts as circular.
        If recurrsionCount > 20 Then
            Return New CircularReferenceResult With {.CircularReferenceFound = True}
        End If

        recurrsionCount = recurrsionCount + 1

        Dim result As New CircularReferenceResult

        Dim basePriceForFlatPercentageModifier As AccessorialItem = Me.PriceSetSelectedModifiers.Find(Function(acc) acc.ID = recurrsiveLevel)

        'check if flat percentage
        If basePriceForFlatPercentageModifier IsNot Nothing Then
            If basePriceForFlatPercentageModifier.Calculation = AccessorialItem.CalculationTypes.FlatPercentage Then
                'check for self linking
                If basePriceForFlatPercentageModifier.ID <> currentModifierID Then
                    If basePriceForFlatPercentageModifier.BasePriceForFlatPercentage.IsNotNullOrEmpty Then
                        ' This is a text match on the whole base list, not a parsed comparison.
                        ' For example, if A lists "B,C" and B lists the current ID X, the call for
                        ' B returns X and B.
                        If basePriceForFlatPercentageModifier.BasePriceForFlatPercentage.Contains(currentModifierID.ToString) Then
                            result.CircularReferenceFound = True
                            result.PriceModifier1 = Me.PriceSetSelectedModifiers.Find(Function(acc) acc.ID = currentModifierID)
                            result.PriceModifier2 = basePriceForFlatPercentageModifier
                            Return result
                        Else
                            'it should be a list of guids.
                            Dim basePriceAccessorialIDS As List(Of String) = New List(Of String)(basePriceForFlatPercentageModifier.BasePriceForFlatPercentage.Split(","c))

                            For Each basePriceAccessorialID As String In basePriceAccessorialIDS
                                Dim currentID As Guid

                                If Guid.TryParse(basePriceAccessorialID, currentID) Then
                                    If currentID <> Guid.Empty Then
                                        ' Once one branch reports a cycle, the remaining IDs are
                                        ' skipped so that the found result is kept.
                                        If Not result.CircularReferenceFound Then
                                            result = Me.CircularReferenceExists(currentModifierID, modifierIDToLink, currentID, recurrsionCount)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If

        End If

        Return result
    End Function
End Class
