' Replacement for the maker's utility library (kalinowski_library), written from the program's callers.
Public Module ArrayProcedures

    Public Function Arrays_Sum(ByVal a() As Double) As Double
        Dim dblSum As Double
        For Each Value As Double In a
            dblSum += Value
        Next
        Return dblSum
    End Function

    Public Sub FillArray(ByVal a(,) As Integer, ByVal Value As Integer)
        For i As Integer = 0 To a.GetUpperBound(0)
            For j As Integer = 0 To a.GetUpperBound(1)
                a(i, j) = Value
            Next
        Next
    End Sub

End Module
