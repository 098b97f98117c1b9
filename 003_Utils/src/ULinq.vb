Public Module ULinq
    ''' <summary>
    ''' Returns the source sequence eliminating duplicate elements based on a given
    ''' key comparison
    ''' </summary>
    Public Function DistinctBy(Of TSource, TKey)(ByVal source As IEnumerable(Of TSource), ByVal keySelector As Func(Of TSource, TKey)) As IEnumerable(Of TSource)
        ' Passing Nothing makes the HashSet use the default equality comparer for TKey.
        Return DistinctBy(Of TSource, TKey)(source, keySelector, Nothing)
    End Function

    ''' <summary>
    ''' Returns the source sequence eliminating duplicate elements based on a given
    ''' key comparison, using the specified pluggable comparer.
    ''' </summary>
    Public Iterator Function DistinctBy(Of TSource, TKey)(ByVal source As IEnumerable(Of TSource), ByVal keySelector As Func(Of TSource, TKey), ByVal comparer As IEqualityComparer(Of TKey)) As IEnumerable(Of TSource)
        ' Because this is an iterator, these checks run on the first MoveNext, not when DistinctBy
        ' is called.
        If (source Is Nothing) Then Throw New ArgumentNullException("source")
        If (keySelector Is Nothing) Then Throw New ArgumentNullException("keySelector")
        Dim knownKeys As New HashSet(Of TKey)(comparer)

        For Each element As TSource In source
            ' Add returns False for a key already seen, so only the first element with each key is
            ' yielded, in source order.
            If knownKeys.Add(keySelector(element)) Then
                Yield element
            End If
        Next
    End Function
End Module
