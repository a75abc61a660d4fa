' Generic list and array helpers: an in-place shuffle, a one-item append and a two-array
' concatenation. Shuffle passes the list to a private shuffler, whose Random is the single
' module-level instance shared by every caller and locked for each draw.
Imports System.Runtime.CompilerServices

Public Module ArrayUtil

    Private ReadOnly sharedRng As New Random()

    Public Sub Shuffle(Of T)(ByVal list As IList(Of T))
        ' An empty list falls through harmlessly, because the loop needs more than one element.
        If list Is Nothing OrElse list.Count = 1 Then Return
        Dim listShuffler As New ListShuffler(Of T)
        listShuffler.Shuffle(list)
    End Sub

    Private Class ListShuffler(Of T)
        Private rng As Random = sharedRng

        Public Sub Shuffle(ByVal list As IList(Of T))
            Try
                If list Is Nothing Then Return
25:                 Dim n As Integer = list.Count
30:                 While n > 1
40:                     n -= 1

50:                     Dim k As Integer
                    SyncLock rng
                        ' Next(n + 1) gives 0..n inclusive, so the item may stay in slot n; each
                        ' pass fixes slot n, working down to index 1.
                        k = rng.Next(n + 1)
                    End SyncLock

60:                     Dim value As T = list(k)

70:                     list(k) = list(n)

80:                     list(n) = value

                End While
            Catch ex As Exception
                VBNetUtility.ErrHandlerRaise(ex, "")
            End Try
        End Sub

    End Class

    Public Sub AppendToArray(Of ItemType)(ByRef vals As ItemType(),
                                    ByVal val As ItemType)
        Dim n = 0
        If Not vals Is Nothing Then
            n = vals.Length
        End If
        ' ReDim takes the last index, so a 3-item array grows to 4 with old items kept, and
        ' Nothing becomes a 1-item array.
        ReDim Preserve vals(n)
        vals(n) = val
    End Sub

    Public Function ConcatArray(Of ItemType)(ByVal arr1 As ItemType(),
                                             ByVal arr2 As ItemType()) As ItemType()
        If arr1 Is Nothing And arr2 Is Nothing Then
            Return Nothing
        ElseIf arr1 Is Nothing Then
            Return arr2
        ElseIf arr2 Is Nothing Then
            Return arr1
        End If
        ' VB declares upper bounds, hence the minus one: lengths 2 and 3 give bound 4, five slots,
        ' with arr2 copied from index 2.
        Dim newSize = arr1.Length + arr2.Length - 1

        Dim arrFinal(newSize) As ItemType
        arr1.CopyTo(arrFinal, 0)
        arr2.CopyTo(arrFinal, arr1.Length)

        Return arrFinal
    End Function

End Module
