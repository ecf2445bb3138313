' Replacement for the maker's utility library (kalinowski_library), written from the program's callers.
Public Module Statistics

    Public Function MeanArithmetic(ByVal a() As Double) As Double
        Return ArrayProcedures.Arrays_Sum(a) / a.Length
    End Function

    ''' <summary>
    ''' The sample variance (divisor n - 1) when blnSample, else the population variance.
    ''' </summary>
    Public Function Variance(ByVal a() As Double, ByVal blnSample As Boolean) As Double
        Dim dblMean As Double = MeanArithmetic(a)
        Dim dblSum As Double
        For Each Value As Double In a
            dblSum += (Value - dblMean) ^ 2
        Next
        If blnSample Then Return dblSum / (a.Length - 1)
        Return dblSum / a.Length
    End Function

End Module
