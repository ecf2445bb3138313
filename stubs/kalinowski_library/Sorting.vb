' Replacement for the maker's utility library (kalinowski_library), written from the program's callers.
Public Module Sorting

    Public Sub SwapDoubles(ByRef a As Double, ByRef b As Double)
        Dim temp As Double = a
        a = b
        b = temp
    End Sub

    Public Sub SwapDoubles(ByRef a As Integer, ByRef b As Integer)
        Dim temp As Integer = a
        a = b
        b = temp
    End Sub

    ''' <summary>
    ''' The order of indexes that sorts a, ascending unless blnDescending; a is left as it is.
    ''' </summary>
    Public Function HeapSortIndex(ByVal a() As Integer, ByVal blnDescending As Boolean) As Integer()
        Dim n As Integer = a.Length
        Dim index(n - 1) As Integer
        For i As Integer = 0 To n - 1
            index(i) = i
        Next
        For i As Integer = n \ 2 - 1 To 0 Step -1
            SiftDown(a, index, i, n, blnDescending)
        Next
        For last As Integer = n - 1 To 1 Step -1
            SwapDoubles(index(0), index(last))
            SiftDown(a, index, 0, last, blnDescending)
        Next
        Return index
    End Function

    Private Sub SiftDown(ByVal a() As Integer, ByVal index() As Integer, ByVal root As Integer, ByVal n As Integer, ByVal blnDescending As Boolean)
        Do While 2 * root + 1 < n
            Dim child As Integer = 2 * root + 1
            If child + 1 < n AndAlso Before(a(index(child)), a(index(child + 1)), blnDescending) Then child += 1
            If Not Before(a(index(root)), a(index(child)), blnDescending) Then Exit Do
            SwapDoubles(index(root), index(child))
            root = child
        Loop
    End Sub

    Private Function Before(ByVal x As Integer, ByVal y As Integer, ByVal blnDescending As Boolean) As Boolean
        If blnDescending Then Return x > y
        Return x < y
    End Function

    ''' <summary>
    ''' Sorts b ascending and moves a's entries with it; equal keys keep their order.
    ''' </summary>
    Public Sub ParallelBubbleSort(ByVal a() As Integer, ByVal b() As Integer)
        For pass As Integer = 0 To b.Length - 2
            For i As Integer = 0 To b.Length - 2 - pass
                If b(i) > b(i + 1) Then
                    SwapDoubles(b(i), b(i + 1))
                    SwapDoubles(a(i), a(i + 1))
                End If
            Next
        Next
    End Sub

End Module
