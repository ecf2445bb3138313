' Replacement for the maker's utility library (kalinowski_library), written from the program's callers.
Public Module RandomNumbers

    Private ReadOnly mGenerator As New System.Random

    ''' <summary>
    ''' Uniform in [0, 1).
    ''' </summary>
    Public Function RandomDouble() As Double
        Return mGenerator.NextDouble()
    End Function

    ''' <summary>
    ''' Inclusive at both ends.
    ''' </summary>
    Public Function RandomInteger(ByVal Lowest As Integer, ByVal Highest As Integer) As Integer
        Return mGenerator.Next(Lowest, Highest + 1)
    End Function

    ''' <summary>
    ''' Index g drawn with probability p(g); p sums to 1.
    ''' </summary>
    Public Function RandomNumberDistribution(ByVal p() As Double) As Integer
        Dim dblRandom As Double = mGenerator.NextDouble()
        Dim dblSum As Double
        Dim LastPositive As Integer
        For g As Integer = 0 To p.Length - 1
            If p(g) <= 0 Then Continue For
            LastPositive = g
            dblSum += p(g)
            If dblRandom < dblSum Then Return g
        Next
        Return LastPositive
    End Function

End Module
